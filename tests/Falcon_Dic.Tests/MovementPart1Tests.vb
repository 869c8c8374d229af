''' <summary>Asset movements part 1: notable points, transfers, transformer, disconnector, regulator and compensator equipment.</summary>
Public Class MovementPart1Tests

    ''' <summary>
    ''' Fixed movement date passed to every mutating call. Stored dates are compared as yyyy-mm-dd
    ''' ("2024-05-06") and form text as dd/MM/yyyy ("06/05/2024"), so changing it means changing
    ''' both kinds of expected string.
    ''' </summary>
    Private Shared ReadOnly Day As New Date(2024, 5, 6)

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this runs before every test and
    ''' each one starts from the same two seeded points, 10001 and 10002.
    ''' </summary>
    Public Sub New()
        Db.Open()
        ' Every fixture row uses an id between 10000 and 10999, so clearing that range first lets
        ' a rerun start clean even after an earlier failed test left rows behind.
        For Each T As String In {"ponto_notavel", "ponto_notavel_pat", "ponto_notavel_protecoes", "ponto_notavel_estruturas", "ponto_notavel_usuo_mutuo",
                                 "un_consumidor", "un_consumidor_dlo", "ponto_iluminacao", "ponto_iluminacao_del", "ponto_iluminacao_dlo", "un_transformador_dlo", "un_transformador_del", "un_transformador"}
            Db.Exec("DELETE FROM `falcon`.`" & T & "` WHERE `id` BETWEEN 10000 AND 10999")
        Next
        ' The dmv rows get their own ids from the database (the replacement test reads its parent
        ' id back by query), so their cleanup is keyed on id_ponto_notavel rather than on id.
        Db.Exec("DELETE FROM `falcon`.`ponto_notavel_dmv` WHERE `id_ponto_notavel` BETWEEN 10000 AND 10999")
        ' Point 10001 has a region, an install date and coordinates (10.5, 20.5). Point 10002 has
        ' coordinates (30.25, 40.75) but a NULL region and install date, and situation 5. The
        ' transfer test reads 30.25 and 40.75 back, and the form test expects the NULL date to
        ' show up as 1900-01-01.
        Db.Exec("INSERT INTO `falcon`.`ponto_notavel` (`id`, `sigla`, `descricao`, `id_tipo_ponto_notavel`, `id_situacao_ponto_notavel`, `r_nox`, `r_noy`, `id_regiao`, `sg_regiao`, `ds_regiao`, `dt_instalacao`) VALUES " &
                "(10001, 'P1', 'Poste um', 1, 1, 10.5, 20.5, 4, 'R4', 'Regiao 4', '2020-01-02'), (10002, 'P2', 'Poste dois', 1, 5, 30.25, 40.75, NULL, NULL, NULL, NULL)")
        ' Both points get a _pat row, where deactivation is expected to stamp dt_desativacao.
        Db.Exec("INSERT INTO `falcon`.`ponto_notavel_pat` (`id`) VALUES (10001), (10002)")
        ' Only point 10001 gets protection, structure and mutual-use rows, each with id 10001. The
        ' replacement test expects the protection row to be relinked to 10002.
        Db.Exec("INSERT INTO `falcon`.`ponto_notavel_protecoes` (`id`, `id_ponto_notavel`) VALUES (10001, 10001)")
        Db.Exec("INSERT INTO `falcon`.`ponto_notavel_estruturas` (`id`, `id_ponto_notavel`) VALUES (10001, 10001)")
        Db.Exec("INSERT INTO `falcon`.`ponto_notavel_usuo_mutuo` (`id`, `id_ponto_notavel`) VALUES (10001, 10001)")
        ' The symbol configuration for point type 1 is deleted and inserted again so that exactly
        ' one row with known file names exists. Tests expect desativado.svg after a deactivation
        ' and ativo.svg on an installed point. This delete is not limited to the 10000–10999
        ' range.
        Db.Exec("DELETE FROM `falcon`.`cnf_user_obj_pnt` WHERE `id_tipo_ponto_notavel` = 1")
        Db.Exec("INSERT INTO `falcon`.`cnf_user_obj_pnt` (`id_tipo_ponto_notavel`, `arq_simb_atv`, `arq_simb_dst`, `arq_simb_prj`) VALUES (1, 'ativo.svg', 'desativado.svg', 'projeto.svg')")
    End Sub

    <Fact>
    Public Sub Upd_Notable_Point_Situation_Deactivates_A_Point_Without_Characteristic()
        Dim Ok As Boolean
        ' Ok is assigned inside the lambda because Run_Answering takes a Sub, and the local
        ' variable is captured by the closure.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Upd_Notable_Point_Situation(10001, 3, Day))
        ' The message argument is shown only when the assertion fails; joining Ui.Messages with "
        ' | " puts everything collected there into the failure text.
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        ' Situation 3 on point 10001 is expected to set sigla DES, stamp dt_retirado on the point
        ' and dt_desativacao on its _pat row, and switch the symbol to the deactivated file seeded
        ' in the constructor.
        Assert.Equal("DES", Str("SELECT `sg_situacao_ponto_notavel` FROM `falcon`.`ponto_notavel` WHERE `id` = 10001"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_retirado`, '%Y-%m-%d') FROM `falcon`.`ponto_notavel` WHERE `id` = 10001"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_desativacao`, '%Y-%m-%d') FROM `falcon`.`ponto_notavel_pat` WHERE `id` = 10001"))
        Assert.Equal("desativado.svg", Str("SELECT `arquivo_simbologia` FROM `falcon`.`ponto_notavel` WHERE `id` = 10001"))
    End Sub

    <Fact>
    Public Sub Movements_Of_Protections_Structures_And_Shared_Uses_Stamp_Removal_Only_When_Deactivated()
        ' All three link-table movements take the same point, situation 3 and date. Each is
        ' asserted inside the lambda, so a false result fails the test at that call.
        Ui.Run_Answering(Sub()
                             Assert.True(Mod_Query.Upd_Notable_Point_Protected_Movement(10001, 3, Day))
                             Assert.True(Mod_Query.Upd_Notable_Point_Structure_Movement(10001, 3, Day))
                             Assert.True(Mod_Query.Upd_Notable_Point_Mutual_Use_Movement(10001, 3, Day))
                         End Sub)
        For Each T As String In {"ponto_notavel_protecoes", "ponto_notavel_estruturas", "ponto_notavel_usuo_mutuo"}
            Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_retirado`, '%Y-%m-%d') FROM `falcon`.`" & T & "` WHERE `id` = 10001"))
        Next
        ' Only the protection stamp is cleared before the second call; if it were left in place,
        ' the NULL check below would fail because of the first call's stamp.
        Db.Exec("UPDATE `falcon`.`ponto_notavel_protecoes` SET `dt_retirado` = NULL WHERE `id` = 10001")
        ' Calling again with situation 5 must not stamp dt_retirado. This shows the stamp depends
        ' on the situation passed, not merely on the call being made.
        Ui.Run_Answering(Sub() Assert.True(Mod_Query.Upd_Notable_Point_Protected_Movement(10001, 5, Day)))
        ' Assert.Null expects Str to return Nothing for a NULL column.
        Assert.Null(Str("SELECT `dt_retirado` FROM `falcon`.`ponto_notavel_protecoes` WHERE `id` = 10001"))
    End Sub

    ''' <summary>
    ''' Shared column list for the point grids. Both the old and new grids in the replacement call,
    ''' and the installed-only call, use it so all point grids have the same shape.
    ''' </summary>
    Private Shared ReadOnly Point_Columns As String() = {
        "id_ponto_notavel", "sg_ponto_notavel", "ds_ponto_notavel", "dt_movimento", "id_tipo_eq_movimento", "sg_tipo_eq_movimento", "ds_tipo_eq_movimento",
        "id_tipo_pnt_movimento", "sg_tipo_pnt_movimento", "ds_tipo_pnt_movimento", "id_tipo_pnt_mov_clas", "sg_tipo_pnt_mov_clas", "ds_tipo_pnt_mov_clas",
        "id_tipo_pnt_causas", "sg_tipo_pnt_causas", "ds_tipo_pnt_causas", "id_material_almox", "ds_material_almox", "id_prj", "sg_prj", "ds_prj",
        "id_pat", "ds_pat", "id_pat_det", "modelo", "ordem", "sub_ordem", "id_seq_fatd", "id_os_fatd", "id_sub_os_fatd", "id_regiao", "sg_regiao", "ds_regiao",
        "id_tipo_situacao_dmv", "sg_tipo_situacao_dmv", "ds_tipo_situacao_dmv", "id_situacao_ponto_notavel", "sg_situacao_ponto_notavel", "ds_situacao_ponto_notavel",
        "id_caracteristica", "sg_caracteristica", "ds_caracteristica", "dt_instalacao", "dt_retirado", "desativa", "observacao", "validacao", "quantidade"}

    <Fact>
    Public Sub Add_Notable_Point_Dmv_Replaces_A_Point_And_Its_Job_Moves_The_Links()
        ' The removed point 10001 carries a cause (id 7, "Abalroamento"), a class (id 2) and
        ' desativa 1. The installed point 10002 below carries desativa 0.
        Dim Old_Grid = Grid(Point_Columns, "id_ponto_notavel", 10001, "sg_ponto_notavel", "P1", "ds_ponto_notavel", "Poste um", "dt_movimento", Day,
                            "id_tipo_pnt_causas", 7, "sg_tipo_pnt_causas", "AB", "ds_tipo_pnt_causas", "Abalroamento", "id_tipo_pnt_mov_clas", 2,
                            "sg_tipo_pnt_mov_clas", "MC", "ds_tipo_pnt_mov_clas", "Classe", "desativa", 1)
        Dim New_Grid = Grid(Point_Columns, "id_ponto_notavel", 10002, "sg_ponto_notavel", "P2", "ds_ponto_notavel", "Poste dois", "dt_movimento", Day, "desativa", 0)
        Dim Report_Columns As String() = {"id_laudo_almox", "id_material_origem", "id_prj", "sg_prj", "ds_prj", "ds_laudo_almox", "descr_material_origem", "unidade_origem",
                                          "quantidade_origem", "almox_origem", "destino", "unidade_destino", "quantidade_destino", "almox_destino"}
        ' The report grid has columns but no rows, so this first call writes no laudo links. The
        ' out grid carries one row for saida 9, material 8, quantity 2.
        Dim Report = Grid(Report_Columns)
        Dim Out = Grid({"id_saida_almox", "id_material", "id_prj", "sg_prj", "ds_prj", "ds_saida_almox", "descricao", "unidade",
                        "quantidade_requisitada", "quantidade_saida", "quantidade_devolvida"}, "id_saida_almox", 9, "id_material", 8, "quantidade_saida", 2)
        Dim Call_Form As New Clas_Forms.Call_Forms With {.Rule_Mov = Clas_Objetos.CO_Rule_Mov_Eq_Replace}
        Dim Ok As Boolean
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Notable_Point_Dmv(New_Grid, Old_Grid, Report, Out, Call_Form))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        ' Parent is the dmv id recorded for the removed point. The installed point's row and the
        ' saida rows are expected to reference it through id_parent.
        Dim Parent As String = Str("SELECT `id` FROM `falcon`.`ponto_notavel_dmv` WHERE `id_ponto_notavel` = 10001")
        Assert.Equal("Abalroamento", Str("SELECT `ds_tipo_pnt_causas` FROM `falcon`.`ponto_notavel_dmv` WHERE `id` = " & Parent))
        Assert.Equal(Parent, Str("SELECT `id_parent` FROM `falcon`.`ponto_notavel_dmv` WHERE `id_ponto_notavel` = 10002"))
        ' The constructor does not clear ponto_notavel_saida_dmv, so saida 9 may have several
        ' rows; MAX reduces them to a single value to compare.
        Assert.Equal(Parent, Str("SELECT MAX(`id_parent`) FROM `falcon`.`ponto_notavel_saida_dmv` WHERE `id_saida_almox` = 9"))
        ' The relinked protection row, the removed point's dt_retirado and the new point's symbol
        ' are read through Wait_For, while the situation and _pat date below are read directly
        ' with Str.
        Assert.Equal("10002", Wait_For("SELECT `id_ponto_notavel` FROM `falcon`.`ponto_notavel_protecoes` WHERE `id` = 10001", "10002"))
        Assert.Equal("2024-05-06", Wait_For("SELECT DATE_FORMAT(`dt_retirado`, '%Y-%m-%d') FROM `falcon`.`ponto_notavel` WHERE `id` = 10001", "2024-05-06"))
        ' No situation argument is passed to Add_Notable_Point_Dmv, yet the removed point is
        ' expected to end at situation 3 with its _pat deactivation date stamped.
        Assert.Equal("3", Str("SELECT `id_situacao_ponto_notavel` FROM `falcon`.`ponto_notavel` WHERE `id` = 10001"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_desativacao`, '%Y-%m-%d') FROM `falcon`.`ponto_notavel_pat` WHERE `id` = 10001"))
        ' Point 10002 was seeded at situation 5 and is expected to receive the active symbol file
        ' once installed.
        Assert.Equal("ativo.svg", Wait_For("SELECT `arquivo_simbologia` FROM `falcon`.`ponto_notavel` WHERE `id` = 10002", "ativo.svg"))
        ' With no removed point, the report rows take the installed row as their parent.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Notable_Point_Dmv(Grid(Point_Columns, "id_ponto_notavel", 10003, "dt_movimento", Day, "desativa", 0), Grid(Point_Columns),
                                                                    Grid(Report_Columns, "id_laudo_almox", 10003, "id_material_origem", 6), Grid({"id_saida_almox"}), Call_Form))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        ' Point 10003 has no ponto_notavel row, but its dmv rows fall inside the constructor's dmv
        ' cleanup range. MAX is used because ponto_notavel_laudo_dmv is never cleared.
        Assert.Equal(Str("SELECT `id` FROM `falcon`.`ponto_notavel_dmv` WHERE `id_ponto_notavel` = 10003"), Str("SELECT MAX(`id_parent`) FROM `falcon`.`ponto_notavel_laudo_dmv` WHERE `id_laudo_almox` = 10003"))
    End Sub

    <Fact>
    Public Sub Set_Dmv_And_FromTo_Fill_The_Form_And_The_Nickname_Job_Runs()
        ' Plain controls receive the point's own fields, and controls ending in "Origem" receive
        ' the Set_FromTo call for that suffix. No "Destino" text box exists, so only the picker
        ' records the second call.
        Dim F = Form_With("Txt_Sg_Ponto_Notavel", "Txt_Ds_Ponto_Notavel", "Txt_Id_Regiao", "Txt_Sg_Regiao", "Txt_Dt_Instalacao",
                          "Txt_Id_Ponto_Notavel_Origem", "Txt_Sg_Ponto_Notavel_Origem", "Txt_Ds_Regiao_Origem")
        Dim Picker As New DateTimePicker With {.Name = "Dtp_Dt_Instalacao_Destino"}
        F.Controls.Add(Picker)
        Dim Found As Boolean
        Ui.Run_Answering(Sub()
                             Found = Mod_Query.Set_Dmv_Notable_Point(F, 10001)
                             Mod_Query.Set_FromTo_Notable_Point(F, 10001, "Origem")
                             Mod_Query.Set_FromTo_Notable_Point(F, 10002, "Destino")
                         End Sub)
        ' Found is the result of Set_Dmv_Notable_Point alone; the two Set_FromTo calls return
        ' nothing that is checked.
        Assert.True(Found, String.Join(" | ", Ui.Messages))
        Assert.Equal("Poste um", Text_Of(F, "Txt_Ds_Ponto_Notavel"))
        Assert.Equal("R4", Text_Of(F, "Txt_Sg_Regiao"))
        ' The install date stored as '2020-01-02' is expected as text in day/month/year order,
        ' "02/01/2020".
        Assert.Equal("02/01/2020", Text_Of(F, "Txt_Dt_Instalacao"))
        Assert.Equal("10001", Text_Of(F, "Txt_Id_Ponto_Notavel_Origem"))
        Assert.Equal("Regiao 4", Text_Of(F, "Txt_Ds_Regiao_Origem"))
        ' Point 10002 has a NULL install date, and the destination picker is expected to hold
        ' 1900-01-01 in its place.
        Assert.Equal(New Date(1900, 1, 1), Picker.Value)
        ' The job is created outside Run_Answering. The nickname is expected to be sigla, " - ",
        ' then descricao, which gives "P1 - Poste um" for point 10001.
        Mod_Query.Create_Job_Notable_Point(10001)
        Assert.Equal("P1 - Poste um", Wait_For("SELECT `apelido` FROM `falcon`.`ponto_notavel` WHERE `id` = 10001", "P1 - Poste um"))
    End Sub

    <Fact>
    Public Sub Transfers_Move_A_Consumer_Unit_And_A_Lighting_Point_To_The_New_Point()
        ' Every table seeded here is in the constructor's cleanup list, so these rows are removed
        ' before the next test.
        Db.Exec("INSERT INTO `falcon`.`un_consumidor` (`id`) VALUES (10001)")
        Db.Exec("INSERT INTO `falcon`.`un_consumidor_dlo` (`id`, `id_ponto_notavel`) VALUES (10001, 10001)")
        Db.Exec("INSERT INTO `falcon`.`un_transformador` (`id`, `instalacao`, `descricao`) VALUES (10001, 'T-1', 'Trafo um')")
        Db.Exec("INSERT INTO `falcon`.`ponto_iluminacao` (`id`) VALUES (10001)")
        Db.Exec("INSERT INTO `falcon`.`ponto_iluminacao_del` (`id`) VALUES (10001)")
        Db.Exec("INSERT INTO `falcon`.`ponto_iluminacao_dlo` (`id`, `id_ponto_notavel`) VALUES (10001, 10001)")
        Ui.Run_Answering(Sub()
                             ' The trailing 10001 is the same id as the seeded transformer unit,
                             ' whose instalacao "T-1" is expected to end up in the consumer link
                             ' row.
                             Assert.True(Mod_Query.Trf_Notable_Point_Consumer_Unit(10001, 10002, 10001, 0, 0, 0, 10001))
                             Assert.True(Mod_Query.Trf_Notable_Point_Lighting_Point(10001, 10002, 10001, 0, 0, 10001))
                         End Sub)
        Assert.Equal("10002", Str("SELECT `id_ponto_notavel` FROM `falcon`.`un_consumidor_dlo` WHERE `id` = 10001"))
        Assert.Equal("T-1", Str("SELECT `in_un_transformador` FROM `falcon`.`un_consumidor_dlo` WHERE `id` = 10001"))
        ' The target point's coordinates are copied onto the moved objects: 30.25 into the
        ' consumer's f_nox and 40.75 into the lighting point's f_noy.
        Assert.Equal("30.25", Str("SELECT `f_nox` FROM `falcon`.`un_consumidor` WHERE `id` = 10001"))
        Assert.Equal("P2", Str("SELECT `sg_ponto_notavel` FROM `falcon`.`ponto_iluminacao_dlo` WHERE `id` = 10001"))
        Assert.Equal("40.75", Str("SELECT `f_noy` FROM `falcon`.`ponto_iluminacao` WHERE `id` = 10001"))
    End Sub

    <Fact>
    Public Sub A_Consumer_Unit_Moves_To_A_Point_Without_Coordinates()
        ' Point 10002's coordinates are set to NULL so the transfer must still relink without
        ' values to copy. The trailing argument is 0 rather than a transformer id.
        Db.Exec("UPDATE `falcon`.`ponto_notavel` SET `r_nox` = NULL, `r_noy` = NULL WHERE `id` = 10002")
        Db.Exec("INSERT INTO `falcon`.`un_consumidor` (`id`) VALUES (10001)")
        Db.Exec("INSERT INTO `falcon`.`un_consumidor_dlo` (`id`, `id_ponto_notavel`) VALUES (10001, 10001)")
        Dim Ok As Boolean
        Ui.Run_Answering(Sub() Ok = Mod_Query.Trf_Notable_Point_Consumer_Unit(10001, 10002, 10001, 0, 0, 0, 0))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("10002", Str("SELECT `id_ponto_notavel` FROM `falcon`.`un_consumidor_dlo` WHERE `id` = 10001"))
    End Sub

    ''' <summary>An equipment row (with _del, _dlo, _pat) and a unit whose location is notable point 10001.</summary>
    Private Shared Sub Equipment(ByVal Kind As String, ByVal Point_Column As String)
        ' Six tables per kind (eq, its _del, _dlo and _pat, the unit and its _dlo) are cleared in
        ' the fixture id range.
        For Each T As String In {"eq_" & Kind, "eq_" & Kind & "_del", "eq_" & Kind & "_dlo", "eq_" & Kind & "_pat", "un_" & Kind, "un_" & Kind & "_dlo"}
            Db.Exec("DELETE FROM `falcon`.`" & T & "` WHERE `id` BETWEEN 10000 AND 10999")
        Next
        ' Only the regulator and compensator tests query their _dmv tables, so only those kinds
        ' get a dmv cleanup, keyed on id_eq_<kind>.
        If Kind = "regulador" OrElse Kind = "compensador_reativo" Then Db.Exec("DELETE FROM `falcon`.`eq_" & Kind & "_dmv` WHERE `id_eq_" & Kind & "` BETWEEN 10000 AND 10999")
        ' In the replacement tests equipment 10001 ("Novo") is the one installed and 10002
        ' ("Antigo") the one removed.
        Db.Exec("INSERT INTO `falcon`.`eq_" & Kind & "` (`id`, `nr_serie`, `descricao`) VALUES (10001, 'S-1', 'Novo'), (10002, 'S-2', 'Antigo')")
        For Each Suffix As String In {"_del", "_dlo", "_pat"}
            Db.Exec("INSERT INTO `falcon`.`eq_" & Kind & Suffix & "` (`id`) VALUES (10001), (10002)")
        Next
        Db.Exec("INSERT INTO `falcon`.`un_" & Kind & "` (`id`, `instalacao`, `descricao`) VALUES (10001, 'U-1', 'Unidade um')")
        ' The point column differs by kind: the disconnector and regulator use id_ponto_notavel_1,
        ' while the transformer and compensator use id_ponto_notavel.
        Db.Exec("INSERT INTO `falcon`.`un_" & Kind & "_dlo` (`id`, `" & Point_Column & "`) VALUES (10001, 10001)")
        For Each T As String In {"situacao_eq_" & Kind, "posicao_eq_" & Kind}
            ' INSERT IGNORE keeps lookup rows that already exist, so ids 1–6 are present on every
            ' run. Expected texts such as "Rede" (2), "ALM" (5) and "RES" (1) assume the rows hold
            ' these values.
            Db.Exec("INSERT IGNORE INTO `falcon`.`" & T & "` (`id`, `sigla`, `descricao`) VALUES (1, 'RES', 'Reserva'), (2, 'RED', 'Rede'), (3, 'EMP', 'Empresa'), (4, 'LIQ', 'Liquidado'), (5, 'ALM', 'Almoxarifado'), (6, 'PAR', 'Particular')")
        Next
        ' Reason 2 with description "Queima" is what both removal tests expect in
        ' ds_tipo_motivo_movimento.
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_motivo_movimento` (`id`, `sigla`, `descricao`) VALUES (2, 'QB', 'Queima'), (3, 'MN', 'Manutencao')")
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_eq_movimento` (`id`, `sigla`, `descricao`) VALUES (1, 'I', 'Instalacao'), (2, 'R', 'Retirada'), (3, 'D', 'Desativacao')")
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_situacao_dmv` (`id`, `sigla`, `descricao`) VALUES (1, 'INC', 'Inclusao')")
    End Sub

    <Fact>
    Public Sub Transformer_Install_Fills_The_Form_And_Its_Job_Locates_It()
        Equipment("transformador", "id_ponto_notavel")
        ' The lower-case "h1" on the unit is expected to reach the equipment's _del row
        ' upper-cased as "H1".
        Db.Exec("UPDATE `falcon`.`un_transformador` SET `x1` = 'h1' WHERE `id` = 10001")
        Dim Ok As Boolean
        ' An install of 10001 on unit 10001 with situation 2 and position 3 is expected to copy
        ' the unit's instalacao "U-1" and stamp the _pat immobilization date.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Upd_Eq_Transformer_Situation(10001, 10001, Clas_Objetos.CO_Rule_Mov_Eq_Install, 2, 3, Day))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("U-1", Str("SELECT `in_un_transformador` FROM `falcon`.`eq_transformador` WHERE `id` = 10001"))
        Assert.Equal("H1", Str("SELECT `x1` FROM `falcon`.`eq_transformador_del` WHERE `id` = 10001"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_imobilizacao`, '%Y-%m-%d') FROM `falcon`.`eq_transformador_pat` WHERE `id` = 10001"))
        Dim F = Form_With("Txt_Nr_Serie", "Txt_Ds_Situacao_Eq_Transformador", "Txt_Sg_Posicao_Eq_Transformador", "Txt_Dt_Instalacao")
        Ui.Run_Answering(Sub() Ok = Mod_Query.Set_Dmv_Eq_Transformer(F, 10001))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("S-1", Text_Of(F, "Txt_Nr_Serie"))
        ' Situation 2 from the install call appears in the form as its lookup description, "Rede".
        Assert.Equal("Rede", Text_Of(F, "Txt_Ds_Situacao_Eq_Transformador"))
        Assert.Equal("06/05/2024", Text_Of(F, "Txt_Dt_Instalacao"))
        ' The job is then expected to locate the equipment at point 10001 and set tipo_instalacao
        ' to "R".
        Mod_Query.Create_Job_Upd_Eq_Transformer(10001)
        Assert.Equal("10001", Wait_For("SELECT `id_ponto_notavel` FROM `falcon`.`eq_transformador_dlo` WHERE `id` = 10001", "10001"))
        Assert.Equal("R", Wait_For("SELECT `tipo_instalacao` FROM `falcon`.`eq_transformador` WHERE `id` = 10001", "R"))
    End Sub

    <Fact>
    Public Sub Disconnector_Removal_Fills_The_Form_With_The_Fuse_And_Its_Job_Runs()
        Equipment("seccionador", "id_ponto_notavel_1")
        ' The fuse capacity fields are set on the equipment row so the form call below can be
        ' checked for copying them.
        Db.Exec("UPDATE `falcon`.`eq_seccionador` SET `id_un_seccionador` = 10001, `id_tipo_capacidade_elo_fusivel` = 4, `sg_tipo_capacidade_elo_fusivel` = '10K', `ds_tipo_capacidade_elo_fusivel` = 'Elo 10K' WHERE `id` = 10001")
        Dim Ok As Boolean
        ' A removal with situation 1 and position 5 is expected to clear the unit link to NULL and
        ' stamp dt_retirado on the _dlo row.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Upd_Eq_Disconnector_Situation(10001, 0, 0, 0, 0, Clas_Objetos.CO_Rule_Mov_Eq_Remove, 1, 5, Day))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Null(Str("SELECT `id_un_seccionador` FROM `falcon`.`eq_seccionador` WHERE `id` = 10001"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_retirado`, '%Y-%m-%d') FROM `falcon`.`eq_seccionador_dlo` WHERE `id` = 10001"))
        Dim F = Form_With("Txt_Nr_Serie", "Txt_Sg_Posicao_Eq_Seccionador", "Txt_Id_Tipo_Capacidade_Elo_Fusivel", "Txt_Sg_Tipo_Capacidade_Elo_Fusivel", "Txt_Ds_Tipo_Capacidade_Elo_Fusivel")
        Ui.Run_Answering(Sub() Ok = Mod_Query.Set_Dmv_Eq_Disconnector(F, 10001))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        ' Position 5 from the removal appears in the form as sigla "ALM".
        Assert.Equal("ALM", Text_Of(F, "Txt_Sg_Posicao_Eq_Seccionador"))
        Assert.Equal("4", Text_Of(F, "Txt_Id_Tipo_Capacidade_Elo_Fusivel"))
        Assert.Equal("Elo 10K", Text_Of(F, "Txt_Ds_Tipo_Capacidade_Elo_Fusivel"))
        Mod_Query.Create_Job_Upd_Eq_Disconnector(10001)
        ' After a removal the job is expected to set tipo_instalacao to "A", whereas the install
        ' tests expect "R".
        Assert.Equal("A", Wait_For("SELECT `tipo_instalacao` FROM `falcon`.`eq_seccionador` WHERE `id` = 10001", "A"))
    End Sub

    <Fact>
    Public Sub Jobs_For_Two_Disconnectors_Created_Back_To_Back_Both_Run()
        Equipment("seccionador", "id_ponto_notavel_1")
        ' tipo_instalacao is reset to NULL on both rows, so an "R" read later can only come from
        ' the job.
        Db.Exec("UPDATE `falcon`.`eq_seccionador` SET `id_un_seccionador` = 10001, `tipo_instalacao` = NULL WHERE `id` IN (10001, 10002)")
        Ui.Run_Answering(Sub()
                             Mod_Query.Create_Job_Upd_Eq_Disconnector(10001)
                             Mod_Query.Create_Job_Upd_Eq_Disconnector(10002)
                         End Sub)
        ' Creating two jobs in a row must add no messages. The second job's effect is then checked
        ' so it is known not to have been dropped.
        Assert.Empty(Ui.Messages)
        Assert.Equal("R", Wait_For("SELECT `tipo_instalacao` FROM `falcon`.`eq_seccionador` WHERE `id` = 10002", "R"))
    End Sub

    <Fact>
    Public Sub Regulator_Replacement_Removes_The_Old_Installs_The_New_And_Its_Job_Runs()
        Equipment("regulador", "id_ponto_notavel_1")
        ' The old regulator 10002 starts linked to the unit at situation 2 with an install date of
        ' 2020-01-01, which the replacement has to overwrite.
        Db.Exec("UPDATE `falcon`.`eq_regulador` SET `id_un_regulador` = 10001, `id_situacao_eq_regulador` = 2 WHERE `id` = 10002")
        Db.Exec("UPDATE `falcon`.`eq_regulador_dlo` SET `dt_instalacao` = '2020-01-01' WHERE `id` = 10002")
        Dim Ok As Boolean
        ' In a replacement the first id is the new equipment and the second the old one; both are
        ' expected to get a dmv row, for a count of 2.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Eq_Regulator_Dmv(10001, 10002, 10001, Day, Day, Clas_Objetos.CO_Rule_Mov_Eq_Replace, 2, 3, False, 0, 0))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("10001", Str("SELECT `id_un_regulador` FROM `falcon`.`eq_regulador` WHERE `id` = 10001"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_instalacao`, '%Y-%m-%d') FROM `falcon`.`eq_regulador_dlo` WHERE `id` = 10001"))
        Assert.Null(Str("SELECT `id_un_regulador` FROM `falcon`.`eq_regulador` WHERE `id` = 10002"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_retirado`, '%Y-%m-%d') FROM `falcon`.`eq_regulador_dlo` WHERE `id` = 10002"))
        ' Although situation 2 is passed, the removed regulator is expected to end with sigla
        ' "RES".
        Assert.Equal("RES", Str("SELECT `sg_situacao_eq_regulador` FROM `falcon`.`eq_regulador` WHERE `id` = 10002"))
        Assert.Equal("2", Str("SELECT COUNT(*) FROM `falcon`.`eq_regulador_dmv` WHERE `id_eq_regulador` IN (10001, 10002)"))
        Dim F = Form_With("Txt_Nr_Serie")
        Ui.Run_Answering(Sub() Mod_Query.Set_Dmv_Eq_Regulator(F, 10001))
        Assert.Equal("S-1", Text_Of(F, "Txt_Nr_Serie"))
        Mod_Query.Create_Job_Upd_Eq_Regulator(10001)
        Assert.Equal("10001", Wait_For("SELECT `id_ponto_notavel` FROM `falcon`.`eq_regulador_dlo` WHERE `id` = 10001", "10001"))
        ' A first id of 0 means a removal with no new equipment. Its Ok is not checked; only the
        ' dmv row with movement type 2 and reason "Queima" is.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Eq_Regulator_Dmv(0, 10001, 10001, Day, Day, Clas_Objetos.CO_Rule_Mov_Eq_Remove, 2, 2, False, 0, 0))
        Assert.Equal("Queima", Str("SELECT `ds_tipo_motivo_movimento` FROM `falcon`.`eq_regulador_dmv` WHERE `id_eq_regulador` = 10001 AND `id_tipo_eq_movimento` = 2"))
    End Sub

    <Fact>
    Public Sub Compensator_Replacement_Removes_The_Old_Installs_The_New_And_Its_Job_Runs()
        Equipment("compensador_reativo", "id_ponto_notavel")
        Db.Exec("UPDATE `falcon`.`eq_compensador_reativo` SET `id_un_compensador_reativo` = 10001 WHERE `id` = 10002")
        ' Type and fuse values are set only on the new compensator so the form call below shows
        ' them being copied.
        Db.Exec("UPDATE `falcon`.`eq_compensador_reativo` SET `id_tipo_compensador_reativo` = 7, `sg_tipo_compensador_reativo` = 'BC', `id_tipo_capacidade_elo_fusivel` = 3, `vl_tipo_capacidade_elo_fusivel` = 10 WHERE `id` = 10001")
        Dim Ok As Boolean
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Eq_Compensator_Reactive_Dmv(10001, 10002, 10001, Day, Day, Clas_Objetos.CO_Rule_Mov_Eq_Replace, 2, 3, False, 0, 0))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        ' The installed compensator is expected to take the unit's instalacao "U-1", while the old
        ' one loses its unit link and gets dt_retirado.
        Assert.Equal("U-1", Str("SELECT `in_un_compensador_reativo` FROM `falcon`.`eq_compensador_reativo` WHERE `id` = 10001"))
        Assert.Null(Str("SELECT `id_un_compensador_reativo` FROM `falcon`.`eq_compensador_reativo` WHERE `id` = 10002"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_retirado`, '%Y-%m-%d') FROM `falcon`.`eq_compensador_reativo_dlo` WHERE `id` = 10002"))
        Dim F = Form_With("Txt_Nr_Serie", "Txt_Id_Tipo_Compensador_Reativo", "Txt_Sg_Tipo_Compensador_Reativo", "Txt_Vl_Tipo_Capacidade_Elo_Fusivel")
        Ui.Run_Answering(Sub() Mod_Query.Set_Dmv_Eq_Compensator_Reactive(F, 10001))
        Assert.Equal("7", Text_Of(F, "Txt_Id_Tipo_Compensador_Reativo"))
        ' The two texts are joined with a space only for this comparison: type sigla "BC" and fuse
        ' value 10 give "BC 10".
        Assert.Equal("BC 10", Text_Of(F, "Txt_Sg_Tipo_Compensador_Reativo") & " " & Text_Of(F, "Txt_Vl_Tipo_Capacidade_Elo_Fusivel"))
        Mod_Query.Create_Job_Upd_Eq_Compensator_Reactive(10001)
        Assert.Equal("10001", Wait_For("SELECT `id_ponto_notavel` FROM `falcon`.`eq_compensador_reativo_dlo` WHERE `id` = 10001", "10001"))
    End Sub

    <Fact>
    Public Sub Compensator_Removal_Alone_Writes_The_Reason_Labels()
        Equipment("compensador_reativo", "id_ponto_notavel")
        Db.Exec("UPDATE `falcon`.`eq_compensador_reativo` SET `id_un_compensador_reativo` = 10001 WHERE `id` = 10002")
        Dim Ok As Boolean
        ' A removal with no incoming equipment (first id 0) must still write the reason labels for
        ' the removed compensator 10002.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Eq_Compensator_Reactive_Dmv(0, 10002, 10001, Day, Day, Clas_Objetos.CO_Rule_Mov_Eq_Remove, 2, 2, False, 0, 0))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("Queima", Str("SELECT `ds_tipo_motivo_movimento` FROM `falcon`.`eq_compensador_reativo_dmv` WHERE `id_eq_compensador_reativo` = 10002"))
    End Sub

End Class
