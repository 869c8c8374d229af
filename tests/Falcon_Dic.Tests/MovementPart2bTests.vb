''' <summary>Asset movements part 2: meters, consumer-unit links, medium- and low-voltage segments, service connections (helpers: MovementKit).</summary>
Public Class MovementPart2bTests

    ''' <summary>
    ''' Movement date shared by the tests. SQL checks format it as year-month-day, while form fields
    ''' are expected to show it as day/month/year text.
    ''' </summary>
    Private Shared ReadOnly Day As New Date(2024, 5, 6)

    ''' <summary>
    ''' This runs before every test because xUnit makes a new instance per test. It clears ids 11100
    ''' to 11199 from the asset, companion and lookup tables, then seeds two consumer units, three
    ''' points and the movement lookup rows.
    ''' </summary>
    Public Sub New()
        Db.Open()
        For Each T As String In {"eq_medidor", "eq_medidor_del", "eq_medidor_dlo", "eq_medidor_pat", "un_consumidor", "un_consumidor_dlo", "conjunto_medicao", "posicao_conjunto_medicao",
                                 "segmento_media_tensao", "segmento_media_tensao_dlo", "segmento_media_tensao_pat", "segmento_baixa_tensao", "segmento_baixa_tensao_dlo", "segmento_baixa_tensao_pat",
                                 "ramal_ligacao", "ramal_ligacao_dlo", "ramal_ligacao_pat", "ponto_notavel"}
            Db.Exec("DELETE FROM `falcon`.`" & T & "` WHERE `id` BETWEEN 11100 AND 11199")
        Next
        For Each T As String In {"eq_medidor", "segmento_media_tensao", "segmento_baixa_tensao", "ramal_ligacao"}
            ' Movement tables follow the pattern <table>_dmv with the foreign column id_<table>.
            ' For eq_medidor, this deletes from eq_medidor_dmv where id_eq_medidor is in range.
            Db.Exec("DELETE FROM `falcon`.`" & T & "_dmv` WHERE `id_" & T & "` BETWEEN 11100 AND 11199")
        Next
        ' Unit 11101 has zone '01', book '02' and account '003'. Unit 11102 leaves all three null.
        Db.Exec("INSERT INTO `falcon`.`un_consumidor` (`id`, `descricao`, `zlc`, `zona`, `livro`, `conta`) VALUES (11101, 'Cliente um', '0102003', '01', '02', '003'), (11102, 'Cliente dois', NULL, NULL, NULL, NULL)")
        Db.Exec("INSERT INTO `falcon`.`un_consumidor_dlo` (`id`) VALUES (11101), (11102)")
        ' All points lie on the x axis: PA at 0, PB at 100 and PC at 25. A segment from PA to PB
        ' is therefore split by PC into pieces of 25 and 75.
        Db.Exec("INSERT INTO `falcon`.`ponto_notavel` (`id`, `sigla`, `descricao`, `r_nox`, `r_noy`) VALUES (11101, 'PA', 'Poste A', 0, 0), (11102, 'PB', 'Poste B', 100, 0), (11103, 'PC', 'Poste C', 25, 0)")
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_eq_movimento` (`id`, `sigla`, `descricao`) VALUES (1, 'I', 'Instalacao'), (2, 'R', 'Retirada'), (3, 'D', 'Desativacao')")
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_situacao_dmv` (`id`, `sigla`, `descricao`) VALUES (1, 'INC', 'Inclusao')")
        ' INSERT IGNORE keeps any existing rows with ids 2 and 3. This is why the meter test
        ' compares against the stored description of reason 3 rather than the literal text here.
        Db.Exec("INSERT IGNORE INTO `falcon`.`tipo_motivo_movimento` (`id`, `sigla`, `descricao`) VALUES (2, 'QB', 'Queima'), (3, 'MN', 'Manutencao')")
    End Sub

    ''' <summary>An asset row with its _del/_dlo/_pat companions (those the table has).</summary>
    Private Shared Sub Asset(ByVal Table As String, ByVal Id As Integer, ByVal Columns As String, ByVal Values As String, ParamArray Suffixes As String())
        ' Columns and Values are spliced in verbatim, and id always comes first. String values
        ' must arrive already quoted, for example "'M-1', 'Medidor novo'".
        Db.Exec("INSERT INTO `falcon`.`" & Table & "` (`id`, " & Columns & ") VALUES (" & Id & ", " & Values & ")")
        ' Each companion table gets only the id. With no suffixes, as for ramal_ligacao in the
        ' link test, only the main row is written.
        For Each Suffix As String In Suffixes
            Db.Exec("INSERT INTO `falcon`.`" & Table & Suffix & "` (`id`) VALUES (" & Id & ")")
        Next
    End Sub

    ' ---- meters ----

    Private Shared Sub Meters()
        ' Meter 11101 is the one installed: situation 1, type 4, 'ELE'/'Eletronico'. The form test
        ' expects these type values back.
        Asset("eq_medidor", 11101, "`sigla`, `descricao`, `id_situacao_eq_medidor`, `id_tipo_eq_medidor`, `sg_tipo_eq_medidor`, `ds_tipo_eq_medidor`", "'M-1', 'Medidor novo', 1, 4, 'ELE', 'Eletronico'", "_del", "_dlo", "_pat")
        ' Meter 11102, in situation 3, is the one removed by the replacement and removal tests.
        Asset("eq_medidor", 11102, "`sigla`, `descricao`, `id_situacao_eq_medidor`", "'M-2', 'Medidor antigo', 3", "_del", "_dlo", "_pat")
    End Sub

    <Fact>
    Public Sub Meter_Replacement_Removes_The_Old_Installs_The_New_Fills_The_Form_And_Its_Job_Runs()
        Meters()
        Dim Ok As Boolean
        ' The arguments, as the assertions show, are: new meter 11101, old meter 11102, unit
        ' 11101, two equal dates, the replace rule, and reasons 2 and 3. A replacement writes one
        ' movement row per meter, hence the count of 2.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Eq_Meterage_Dmv(11101, 11102, 11101, Day, Day, Clas_Objetos.CO_Rule_Mov_Eq_Replace, 2, 3, False, 0, 0))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("2", Str("SELECT COUNT(*) FROM `falcon`.`eq_medidor_dmv` WHERE `id_eq_medidor` IN (11101, 11102)"))
        ' The old meter's row carries reason 3, so its label must equal that id's description in
        ' the lookup table.
        Assert.Equal(Str("SELECT `descricao` FROM `falcon`.`tipo_motivo_movimento` WHERE `id` = 3"), Str("SELECT `ds_tipo_motivo_movimento` FROM `falcon`.`eq_medidor_dmv` WHERE `id_eq_medidor` = 11102"))
        ' The removed meter gets the acronym ALM and a removal date in _dlo. The new one becomes
        ' Instalado with dt_imobilizacao stamped in _pat.
        Assert.Equal("ALM", Str("SELECT `sg_situacao_eq_medidor` FROM `falcon`.`eq_medidor` WHERE `id` = 11102"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_retirado`, '%Y-%m-%d') FROM `falcon`.`eq_medidor_dlo` WHERE `id` = 11102"))
        Assert.Equal("Instalado", Str("SELECT `ds_situacao_eq_medidor` FROM `falcon`.`eq_medidor` WHERE `id` = 11101"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_imobilizacao`, '%Y-%m-%d') FROM `falcon`.`eq_medidor_pat` WHERE `id` = 11101"))
        Dim F = Form_With("Txt_Id_Tipo_Eq_Medidor", "Txt_Ds_Tipo_Eq_Medidor")
        Ui.Run_Answering(Sub() Mod_Query.Set_Dmv_Eq_Meterage(F, 11101))
        Assert.Equal("4", Text_Of(F, "Txt_Id_Tipo_Eq_Medidor"))
        Assert.Equal("Eletronico", Text_Of(F, "Txt_Ds_Tipo_Eq_Medidor"))
        Mod_Query.Create_Job_Upd_Eq_Meterage()
        ' Only this read goes through Wait_For. The old meter's 'A' is then read once, so it must
        ' already be set by the time the new meter shows 'R'.
        Assert.Equal("R", Wait_For("SELECT `tipo_instalacao` FROM `falcon`.`eq_medidor` WHERE `id` = 11101", "R"))
        Assert.Equal("A", Str("SELECT `tipo_instalacao` FROM `falcon`.`eq_medidor` WHERE `id` = 11102"))
    End Sub

    <Fact>
    Public Sub Meter_Removal_By_Parameters_Deactivates_And_Writes_A_Missing_Zone_As_Null()
        Meters()
        ' Only the book is supplied. Unit 11101 does have a zone and an account, yet both are
        ' expected null, so the movement row takes these identifiers from the parameters and not
        ' from the unit.
        Dim Old As New Clas_Dmv.Dmv_Parameters With {.Id_Table = 11102, .Sg_Table = "M-2", .Id_Unity = 11101, .Dt_Moviment = Day, .Deactivates = True, .Identifier_Book = "02"}
        Dim Ok As Boolean
        ' Nothing on the new side makes this a pure removal. Deactivates set to True leads to DES
        ' and a deactivation date in _pat instead of a warehouse return.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Eq_Meterage_Dmv(Old, Nothing))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("DES", Str("SELECT `sg_situacao_eq_medidor` FROM `falcon`.`eq_medidor` WHERE `id` = 11102"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_desativacao`, '%Y-%m-%d') FROM `falcon`.`eq_medidor_pat` WHERE `id` = 11102"))
        Assert.Null(Str("SELECT `zona` FROM `falcon`.`eq_medidor_dmv` WHERE `id_eq_medidor` = 11102"))
        Assert.Equal("02", Str("SELECT `livro` FROM `falcon`.`eq_medidor_dmv` WHERE `id_eq_medidor` = 11102"))
        Assert.Null(Str("SELECT `conta` FROM `falcon`.`eq_medidor_dmv` WHERE `id_eq_medidor` = 11102"))
    End Sub

    ' ---- links of a consumer unit ----

    <Fact>
    Public Sub A_Consumer_Unit_Is_Linked_To_Its_Metering_Set_Meter_And_Service_Connection_By_Their_Own_Labels()
        Meters()
        ' The set and its position are inserted with labels directly. These labels are the values
        ' the consumer unit is expected to copy.
        Db.Exec("INSERT INTO `falcon`.`conjunto_medicao` (`id`, `sigla`, `descricao`) VALUES (11101, 'CM-9', 'Conjunto nove')")
        Db.Exec("INSERT INTO `falcon`.`posicao_conjunto_medicao` (`id`, `sigla`, `descricao`) VALUES (11101, 'POS', 'Posicao')")
        ' Connections are written without companions, because the link calls only read their
        ' acronym and description.
        Asset("ramal_ligacao", 11101, "`sigla`, `descricao`", "'RL-1', 'Ramal um'")
        Asset("ramal_ligacao", 11102, "`sigla`, `descricao`", "'RL-2', 'Ramal dois'")
        Ui.Run_Answering(Sub()
                             Assert.True(Mod_Query.Upd_Un_Consumer_Conjunct_Meterage(11101, 11101))
                             Assert.True(Mod_Query.Upd_Un_Consumer_Eq_Meterage(11101, 11101))
                             ' Both calls name connection 11101. Unit 11101 still shows RL-1
                             ' afterwards, so the first argument is the asset and the second the
                             ' unit: the second call links unit 11102 to the same connection.
                             Assert.True(Mod_Query.Upd_Un_Consumer_Call_Extension(11101, 11101))
                             Assert.True(Mod_Query.Upd_Un_Consumer_Call_Extension(11101, 11102))
                         End Sub)
        Assert.Equal("CM-9", Str("SELECT `sg_conjunto_medicao` FROM `falcon`.`un_consumidor_dlo` WHERE `id` = 11101"))
        Assert.Equal("Conjunto nove", Str("SELECT `ds_conjunto_medicao` FROM `falcon`.`un_consumidor_dlo` WHERE `id` = 11101"))
        Assert.Equal("Medidor novo", Str("SELECT `ds_eq_medidor` FROM `falcon`.`un_consumidor_dlo` WHERE `id` = 11101"))
        Assert.Equal("RL-1", Str("SELECT `sg_ramal_ligacao` FROM `falcon`.`un_consumidor_dlo` WHERE `id` = 11101"))
        Ui.Run_Answering(Sub()
                             ' With both units on connection 11101, the group call moves the units
                             ' of 11101 to 11102. The count of 2 checks this, together with the
                             ' copied description 'Ramal dois'.
                             Assert.True(Mod_Query.Upd_Un_Consumer_Group_Call_Extension(11101, 11102))
                             ' A meter id of 0 clears the unit's meter labels, which shows as a
                             ' null sg_eq_medidor.
                             Assert.True(Mod_Query.Upd_Un_Consumer_Eq_Meterage(0, 11101))
                         End Sub)
        Assert.Equal("2", Str("SELECT COUNT(*) FROM `falcon`.`un_consumidor_dlo` WHERE `id_ramal_ligacao` = 11102 AND `ds_ramal_ligacao` = 'Ramal dois'"))
        Assert.Null(Str("SELECT `sg_eq_medidor` FROM `falcon`.`un_consumidor_dlo` WHERE `id` = 11101"))
    End Sub

    ' ---- segments ----

    Private Shared Function Segment_Columns(ByVal Kind As String) As String()
        ' These are the column names of a segment movement grid, with X standing for the kind. For
        ' "media_tensao", the first becomes id_segmento_media_tensao. Names are separated by
        ' single spaces, so Split yields no empty entries, and no other name contains an uppercase
        ' X.
        Return ("id_segmento_X sg_segmento_X ds_segmento_X dt_movimento id_tipo_eq_movimento sg_tipo_eq_movimento ds_tipo_eq_movimento id_tipo_motivo_movimento sg_tipo_motivo_movimento ds_tipo_motivo_movimento " &
                "id_tipo_pnt_movimento sg_tipo_pnt_movimento ds_tipo_pnt_movimento id_tipo_pnt_mov_clas sg_tipo_pnt_mov_clas ds_tipo_pnt_mov_clas id_tipo_pnt_causas sg_tipo_pnt_causas ds_tipo_pnt_causas " &
                "id_prj sg_prj ds_prj observacao validacao id_pat ds_pat id_pat_det modelo ordem sub_ordem id_seq_fatd id_os_fatd id_sub_os_fatd id_regiao sg_regiao ds_regiao " &
                "id_tipo_situacao_dmv sg_tipo_situacao_dmv ds_tipo_situacao_dmv id_situacao_segmento_X sg_situacao_segmento_X ds_situacao_segmento_X id_segmento_condutor sg_segmento_condutor ds_segmento_condutor " &
                "id_material_almox_fase ds_material_almox_fase id_material_almox_neutro ds_material_almox_neutro vl_comprimento vl_comprimento_extra vl_total_comprimento vl_total_kg_fase vl_total_kg_neutro " &
                "dt_instalacao dt_retirado desativa").Replace("X", Kind).Split(" "c)
    End Function

    Private Shared Sub Segments(ByVal Table As String)
        ' Segment 11101 has length 100 and origin coordinates. Segment 11102 carries region 4
        ' ('R4', 'Regiao 4'), which the situation form test reads back.
        Asset(Table, 11101, "`sigla`, `descricao`, `f_nox`, `f_noy`, `vl_comprimento`", "'S-1', 'Trecho um', 0, 0, 100", "_dlo", "_pat")
        Asset(Table, 11102, "`sigla`, `descricao`, `id_regiao`, `sg_regiao`, `ds_regiao`", "'S-2', 'Trecho dois', 4, 'R4', 'Regiao 4'", "_dlo", "_pat")
        ' The PA and PB links are written to both the main table and _dlo, because the divide,
        ' join and job checks read the points from _dlo.
        For Each Suffix As String In {"", "_dlo"}
            Db.Exec("UPDATE `falcon`.`" & Table & Suffix & "` SET `id_ponto_notavel_1` = 11101, `id_ponto_notavel_2` = 11102 WHERE `id` = 11101")
        Next
    End Sub

    ''' <summary>
    ''' These are the columns of the write-off report grid. A row with id_laudo_almox 11105 lets the
    ''' parent check find the stored report rows afterwards.
    ''' </summary>
    Private Shared ReadOnly Report_Columns As String() = {"id_laudo_almox", "id_material_origem", "id_prj", "sg_prj", "ds_prj", "ds_laudo_almox", "descr_material_origem", "unidade_origem", "quantidade_origem", "almox_origem",
                                                         "destino", "unidade_destino", "quantidade_destino", "almox_destino", "vl_fator_conversao", "vl_total_comprimento", "vl_total_kg"}

    ''' <summary>Installs segment 11101 with no removed segment: the report row, stored before any parent, takes the installed row as its parent.</summary>
    Private Shared Sub Report_Takes_The_Installed_Parent(ByVal Kind As String, ByVal Add As Func(Of DataGridView, DataGridView, DataGridView, DataGridView, Boolean))
        Dim Cols = Segment_Columns(Kind)
        Dim Ok As Boolean
        ' The grids, in order, are: new segment 11101 with desativa 0, an empty removed grid, one
        ' report row for 11105 with origin material 6, and an empty warehouse-out grid.
        Ui.Run_Answering(Sub() Ok = Add(Grid(Cols, "id_segmento_" & Kind, 11101, "dt_movimento", Day, "desativa", 0), Grid(Cols), Grid(Report_Columns, "id_laudo_almox", 11105, "id_material_origem", 6), Grid({"id_saida_almox"})))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        ' MAX is taken on both sides because the replacement earlier in the same test already
        ' wrote a movement for 11101. The report rows must point to the newest header.
        Assert.Equal(Str("SELECT MAX(`id`) FROM `falcon`.`segmento_" & Kind & "_dmv` WHERE `id_segmento_" & Kind & "` = 11101"), Str("SELECT MAX(`id_parent`) FROM `falcon`.`segmento_" & Kind & "_laudo_dmv` WHERE `id_laudo_almox` = 11105"))
    End Sub

    ''' <summary>Replaces segment 11102 by 11101 through the grids of a movement; the old row carries cause and class labels.</summary>
    Private Shared Function Replace_Segment(ByVal Kind As String, ByVal Add As Func(Of DataGridView, DataGridView, DataGridView, DataGridView, Boolean)) As Boolean
        Dim Cols = Segment_Columns(Kind)
        ' The removed row gives cause 7 'AB' 'Abalroamento' and class 2 'MC'. The installed row
        ' repeats the cause but omits the class acronym.
        Dim Old_Grid = Grid(Cols, "id_segmento_" & Kind, 11102, "sg_segmento_" & Kind, "S-2", "dt_movimento", Day, "id_tipo_pnt_causas", 7, "sg_tipo_pnt_causas", "AB",
                            "ds_tipo_pnt_causas", "Abalroamento", "id_tipo_pnt_mov_clas", 2, "sg_tipo_pnt_mov_clas", "MC", "ds_tipo_pnt_mov_clas", "Classe", "desativa", 0)
        Dim New_Grid = Grid(Cols, "id_segmento_" & Kind, 11101, "sg_segmento_" & Kind, "S-1", "dt_movimento", Day, "id_tipo_pnt_causas", 7, "sg_tipo_pnt_causas", "AB",
                            "ds_tipo_pnt_causas", "Abalroamento", "id_tipo_pnt_mov_clas", 2, "ds_tipo_pnt_mov_clas", "Classe", "desativa", 0)
        Dim Report = Grid(Report_Columns)
        ' One warehouse-out row: id 9, material 8, 2 units issued. The medium-voltage test expects
        ' it under the removed segment's header.
        Dim Out = Grid({"id_saida_almox", "id_material", "id_prj", "sg_prj", "ds_prj", "ds_saida_almox", "descricao", "unidade", "quantidade_requisitada", "quantidade_saida",
                        "quantidade_devolvida", "vl_fator_conversao", "vl_total_comprimento", "vl_total_kg"}, "id_saida_almox", 9, "id_material", 8, "quantidade_saida", 2)
        Dim Ok As Boolean
        ' The grids are passed as new, old, report and out, matching the order of the Add
        ' delegate's parameters.
        Ui.Run_Answering(Sub() Ok = Add(New_Grid, Old_Grid, Report, Out))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Return Ok
    End Function

    <Fact>
    Public Sub Medium_Voltage_Replacement_Writes_The_Movement_With_Its_Cause_And_Its_Job_Installs_And_Retires()
        Segments("segmento_media_tensao")
        Replace_Segment("media_tensao", Function(N, O, R, S) Mod_Query.Add_Segment_Medium_Voltage_Dmv(N, O, R, S))
        ' Segment 11102 has a single movement row here. Its id is the parent that both the
        ' installed row and the out row must carry.
        Dim Parent As String = Str("SELECT `id` FROM `falcon`.`segmento_media_tensao_dmv` WHERE `id_segmento_media_tensao` = 11102")
        Assert.Equal("Abalroamento", Str("SELECT `ds_tipo_pnt_causas` FROM `falcon`.`segmento_media_tensao_dmv` WHERE `id` = " & Parent))
        Assert.Equal("Abalroamento", Str("SELECT `ds_tipo_pnt_causas` FROM `falcon`.`segmento_media_tensao_dmv` WHERE `id_segmento_media_tensao` = 11101"))
        Assert.Equal(Parent, Str("SELECT `id_parent` FROM `falcon`.`segmento_media_tensao_dmv` WHERE `id_segmento_media_tensao` = 11101"))
        Assert.Equal(Parent, Str("SELECT MAX(`id_parent`) FROM `falcon`.`segmento_media_tensao_saida_dmv` WHERE `id_saida_almox` = 9"))
        ' Only the installed segment is awaited. The retired segment's RET and its removal date on
        ' the main table are then read directly.
        Assert.Equal("INS", Wait_For("SELECT `sg_situacao_segmento_media_tensao` FROM `falcon`.`segmento_media_tensao` WHERE `id` = 11101", "INS"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_imobilizacao`, '%Y-%m-%d') FROM `falcon`.`segmento_media_tensao_pat` WHERE `id` = 11101"))
        Assert.Equal("RET", Str("SELECT `sg_situacao_segmento_media_tensao` FROM `falcon`.`segmento_media_tensao` WHERE `id` = 11102"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_retirado`, '%Y-%m-%d') FROM `falcon`.`segmento_media_tensao` WHERE `id` = 11102"))
        ' This runs after the replacement, so the report check has to pick the newest of two
        ' headers for 11101.
        Report_Takes_The_Installed_Parent("media_tensao", Function(N, O, R, S) Mod_Query.Add_Segment_Medium_Voltage_Dmv(N, O, R, S))
    End Sub

    <Fact>
    Public Sub Medium_Voltage_Situation_Fills_The_Form_And_Its_Job_Labels_The_Points()
        Segments("segmento_media_tensao")
        ' Situation 1 marks segment 11102 Instalado and stamps its install date. The form then
        ' shows that date as day/month/year and the acronym as INS.
        Ui.Run_Answering(Sub() Assert.True(Mod_Query.Upd_Segment_Medium_Voltage_Situation(11102, 1, Day)))
        Assert.Equal("Instalado", Str("SELECT `ds_situacao_segmento_media_tensao` FROM `falcon`.`segmento_media_tensao` WHERE `id` = 11102"))
        Dim F = Form_With("Txt_Sg_Segmento_Media_Tensao", "Txt_Sg_Regiao", "Txt_Dt_Instalacao", "Txt_Sg_Situacao_Segmento_Media_Tensao")
        Dim Found As Boolean
        Ui.Run_Answering(Sub() Found = Mod_Query.Set_Dmv_Segment_Medium_Voltage(F, 11102))
        Assert.True(Found, String.Join(" | ", Ui.Messages))
        Assert.Equal("S-2", Text_Of(F, "Txt_Sg_Segmento_Media_Tensao"))
        Assert.Equal("R4", Text_Of(F, "Txt_Sg_Regiao"))
        Assert.Equal("06/05/2024", Text_Of(F, "Txt_Dt_Instalacao"))
        Assert.Equal("INS", Text_Of(F, "Txt_Sg_Situacao_Segmento_Media_Tensao"))
        ' The job is given segment 11101, whose point 2 is PB. The label copied from ponto_notavel
        ' is therefore 'PB', and the installation type 'A' is awaited the same way.
        Mod_Query.Create_Job_Upd_Segment_Medium_Voltage(11101)
        Assert.Equal("PB", Wait_For("SELECT `sg_ponto_notavel_2` FROM `falcon`.`segmento_media_tensao_dlo` WHERE `id` = 11101", "PB"))
        Assert.Equal("A", Wait_For("SELECT `tipo_instalacao` FROM `falcon`.`segmento_media_tensao` WHERE `id` = 11101", "A"))
    End Sub

    <Fact>
    Public Sub Dividing_And_Joining_Medium_Voltage_Segments_Move_Their_Points_And_Their_Jobs_Run()
        Segments("segmento_media_tensao")
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Dim Ok As Boolean
        ' Id 11199 lies in the cleared range but is never seeded, so dividing it must return
        ' False.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Divide_Segmento_Media_Tensao(11199, 11103))
        Assert.False(Ok)
        Ui.Run_Answering(Sub() Ok = Mod_Query.Divide_Segmento_Media_Tensao(11101, 11103))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        ' The new piece keeps the acronym S-1 and gets a fresh id, found as the highest id with
        ' that acronym.
        Dim Part As String = Str("SELECT MAX(`id`) FROM `falcon`.`segmento_media_tensao` WHERE `sigla` = 'S-1'")
        Assert.NotEqual("11101", Part)
        ' Cutting at PC (x 25) on the 100-long line from PA (0) to PB (100) leaves 25 for the new
        ' piece and 75 for 11101. The piece ends at PC, and 11101 now starts there.
        Assert.Equal("25|75", Str("SELECT `vl_comprimento` FROM `falcon`.`segmento_media_tensao` WHERE `id` = " & Part) & "|" & Str("SELECT `vl_comprimento` FROM `falcon`.`segmento_media_tensao` WHERE `id` = 11101"))
        Assert.Equal("11103", Str("SELECT `id_ponto_notavel_2` FROM `falcon`.`segmento_media_tensao_dlo` WHERE `id` = " & Part))
        Assert.Equal("11103", Str("SELECT `id_ponto_notavel_1` FROM `falcon`.`segmento_media_tensao_dlo` WHERE `id` = 11101"))
        ' The nickname joins acronym and description with " - " and is awaited rather than read
        ' once.
        Assert.Equal("S-1 - Trecho um", Wait_For("SELECT `apelido` FROM `falcon`.`segmento_media_tensao` WHERE `id` = " & Part, "S-1 - Trecho um"))
        ' Joining the piece back into 11101 restores its first point to PA (11101). The piece is
        ' deactivated, with DES and ativo 0.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Join_Segment_Medium_Voltage(11101, 11101, 0, 0, 11102, 100, 0, CDbl(Part), 100, 100, 0, 0, 0))
        Assert.True(Ok)
        Assert.Equal("11101", Str("SELECT `id_ponto_notavel_1` FROM `falcon`.`segmento_media_tensao_dlo` WHERE `id` = 11101"))
        Assert.Equal("DES", Str("SELECT `sg_situacao_segmento_media_tensao` FROM `falcon`.`segmento_media_tensao` WHERE `id` = " & Part))
        Assert.Equal("0", Str("SELECT `ativo` FROM `falcon`.`segmento_media_tensao` WHERE `id` = " & Part))
        ' The piece's id comes from the database rather than from the 11100–11199 range the
        ' constructor clears, so it is deleted here.
        Db.Exec("DELETE FROM `falcon`.`segmento_media_tensao` WHERE `id` = " & Part)
    End Sub

    <Fact>
    Public Sub Low_Voltage_Replacement_Writes_The_Movement_With_Its_Cause_And_Its_Job_Installs_And_Retires()
        Segments("segmento_baixa_tensao")
        ' This is the same replacement run against the low-voltage tables. The cause label must
        ' reach both the removed row and the installed row.
        Replace_Segment("baixa_tensao", Function(N, O, R, S) Mod_Query.Add_Segment_Lower_Voltage_Dmv(N, O, R, S))
        Assert.Equal("Abalroamento", Str("SELECT `ds_tipo_pnt_causas` FROM `falcon`.`segmento_baixa_tensao_dmv` WHERE `id_segmento_baixa_tensao` = 11102"))
        Assert.Equal("Abalroamento", Str("SELECT `ds_tipo_pnt_causas` FROM `falcon`.`segmento_baixa_tensao_dmv` WHERE `id_segmento_baixa_tensao` = 11101"))
        Assert.Equal("INS", Wait_For("SELECT `sg_situacao_segmento_baixa_tensao` FROM `falcon`.`segmento_baixa_tensao` WHERE `id` = 11101", "INS"))
        Assert.Equal("RET", Str("SELECT `sg_situacao_segmento_baixa_tensao` FROM `falcon`.`segmento_baixa_tensao` WHERE `id` = 11102"))
        Report_Takes_The_Installed_Parent("baixa_tensao", Function(N, O, R, S) Mod_Query.Add_Segment_Lower_Voltage_Dmv(N, O, R, S))
    End Sub

    <Fact>
    Public Sub Low_Voltage_Situation_Form_Project_Flag_And_Job()
        Segments("segmento_baixa_tensao")
        Db.Exec("DELETE FROM `falcon`.`prj_segmento_baixa_tensao` WHERE `id_segmento_baixa_tensao` = 11102")
        ' Any project link for 11102 is cleared first and a fresh active one inserted, so the
        ' change of its flag to 0 can be observed.
        Db.Exec("INSERT INTO `falcon`.`prj_segmento_baixa_tensao` (`id_prj`, `id_segmento_baixa_tensao`, `ativo`) VALUES (5, 11102, 1)")
        Ui.Run_Answering(Sub()
                             ' Situation 2 stamps dt_desativacao in _pat. The form then shows that
                             ' date in the removal field with the label Retirado.
                             Assert.True(Mod_Query.Upd_Segment_Lower_Voltage_Situation(11102, 2, Day))
                             Assert.True(Mod_Query.Upd_Prj_Segment_Lower_Voltage_Active(5, 11102, False))
                         End Sub)
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_desativacao`, '%Y-%m-%d') FROM `falcon`.`segmento_baixa_tensao_pat` WHERE `id` = 11102"))
        Assert.Equal("0", Str("SELECT `ativo` FROM `falcon`.`prj_segmento_baixa_tensao` WHERE `id_segmento_baixa_tensao` = 11102"))
        Dim F = Form_With("Txt_Ds_Segmento_Baixa_Tensao", "Txt_Dt_Retirado", "Txt_Ds_Situacao_Segmento_Baixa_Tensao")
        Dim Found As Boolean
        Ui.Run_Answering(Sub() Found = Mod_Query.Set_Dmv_Segment_Lower_Voltage(F, 11102))
        Assert.True(Found, String.Join(" | ", Ui.Messages))
        Assert.Equal("Trecho dois", Text_Of(F, "Txt_Ds_Segmento_Baixa_Tensao"))
        Assert.Equal("06/05/2024", Text_Of(F, "Txt_Dt_Retirado"))
        Assert.Equal("Retirado", Text_Of(F, "Txt_Ds_Situacao_Segmento_Baixa_Tensao"))
        ' The job for 11101 copies the label of point 1, which is PA.
        Mod_Query.Create_Job_Upd_Segment_Lower_Voltage(11101)
        Assert.Equal("PA", Wait_For("SELECT `sg_ponto_notavel_1` FROM `falcon`.`segmento_baixa_tensao_dlo` WHERE `id` = 11101", "PA"))
    End Sub

    <Fact>
    Public Sub Dividing_And_Joining_Low_Voltage_Segments_Write_The_Low_Voltage_Labels_And_Their_Jobs_Run()
        Segments("segmento_baixa_tensao")
        ' Relabelling situation 3 makes 'Desativado BT' unique to the low-voltage table, so the
        ' join's label must come from there. The usual text is written back at the end.
        Db.Exec("UPDATE `falcon`.`situacao_segmento_baixa_tensao` SET `descricao` = 'Desativado BT' WHERE `id` = 3")
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Dim Ok As Boolean
        Ui.Run_Answering(Sub() Ok = Mod_Query.Divide_Segmento_Baixa_Tensao(11199, 11103))
        Assert.False(Ok)
        Ui.Run_Answering(Sub() Ok = Mod_Query.Divide_Segmento_Baixa_Tensao(11101, 11103))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Dim Part As String = Str("SELECT MAX(`id`) FROM `falcon`.`segmento_baixa_tensao` WHERE `sigla` = 'S-1'")
        Assert.NotEqual("11101", Part)
        Assert.Equal("25|75", Str("SELECT `vl_comprimento` FROM `falcon`.`segmento_baixa_tensao` WHERE `id` = " & Part) & "|" & Str("SELECT `vl_comprimento` FROM `falcon`.`segmento_baixa_tensao` WHERE `id` = 11101"))
        Assert.Equal("S-1 - Trecho um", Wait_For("SELECT `apelido` FROM `falcon`.`segmento_baixa_tensao` WHERE `id` = " & Part, "S-1 - Trecho um"))
        ' After the join, 11101 ends at PB (11102) again, and the piece carries the relabelled
        ' situation.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Join_Segment_Lower_Voltage(11101, 11101, 0, 0, 11102, 100, 0, CDbl(Part), 100, 100, 0, 0, 0))
        Assert.True(Ok)
        Assert.Equal("Desativado BT", Str("SELECT `ds_situacao_segmento_baixa_tensao` FROM `falcon`.`segmento_baixa_tensao` WHERE `id` = " & Part))
        Assert.Equal("11102", Str("SELECT `id_ponto_notavel_2` FROM `falcon`.`segmento_baixa_tensao_dlo` WHERE `id` = 11101"))
        Db.Exec("UPDATE `falcon`.`situacao_segmento_baixa_tensao` SET `descricao` = 'Desativado' WHERE `id` = 3")
        ' This deletes the piece whose id the database assigned, as in the medium-voltage test.
        Db.Exec("DELETE FROM `falcon`.`segmento_baixa_tensao` WHERE `id` = " & Part)
    End Sub

    ' ---- service connections ----

    Private Shared Sub Connections()
        ' Connection 11101 has situation 2, phase material 15 'Cabo 10' and length 30, the values
        ' the form and the loader read. Connection 11102 has situation 1 and an earlier install
        ' date.
        Asset("ramal_ligacao", 11101, "`sigla`, `descricao`, `id_situacao_ramal_ligacao`, `id_material_almox_fase`, `ds_material_almox_fase`, `vl_comprimento`", "'RL-1', 'Ramal novo', 2, 15, 'Cabo 10', 30", "_dlo", "_pat")
        Asset("ramal_ligacao", 11102, "`sigla`, `descricao`, `id_situacao_ramal_ligacao`, `dt_instalacao`", "'RL-2', 'Ramal antigo', 1, '2020-01-02'", "_dlo", "_pat")
        ' Only _dlo gets point 1 = PA, and the job later turns this into the label 'PA'.
        Db.Exec("UPDATE `falcon`.`ramal_ligacao_dlo` SET `id_ponto_notavel_1` = 11101 WHERE `id` = 11101")
    End Sub

    <Fact>
    Public Sub Service_Connection_Replacement_Retires_The_Old_Installs_The_New_Fills_The_Form_And_Its_Job_Runs()
        Connections()
        Dim Ok As Boolean
        ' The replacement writes one row per connection and marks 11102 RET. It also stamps the
        ' movement date as the install date on the main row of 11101.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Call_Extension_Dmv(11101, 11102, 11101, Day, Day, Clas_Objetos.CO_Rule_Mov_Eq_Replace, 2, 3, False, 0, 0, 1))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("2", Str("SELECT COUNT(*) FROM `falcon`.`ramal_ligacao_dmv` WHERE `id_ramal_ligacao` IN (11101, 11102)"))
        Assert.Equal("RET", Str("SELECT `sg_situacao_ramal_ligacao` FROM `falcon`.`ramal_ligacao` WHERE `id` = 11102"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_instalacao`, '%Y-%m-%d') FROM `falcon`.`ramal_ligacao` WHERE `id` = 11101"))
        ' The old connection's movement row must point to an existing laudo row.
        Assert.Equal("1", Str("SELECT COUNT(*) FROM `falcon`.`ramal_ligacao_dmv` `d` JOIN `falcon`.`laudo` `l` ON `l`.`id` = `d`.`id_laudo` WHERE `d`.`id_ramal_ligacao` = 11102"))
        Dim F = Form_With("Txt_Sg_Ramal_Ligacao", "Txt_Ds_Situacao_Ramal_Ligacao", "Txt_Ds_Material_Almox_Fase")
        Dim Found As Boolean
        Ui.Run_Answering(Sub() Found = Mod_Query.Set_Dmv_Call_Extension(F, 11101))
        Assert.True(Found, String.Join(" | ", Ui.Messages))
        Assert.Equal("RL-1", Text_Of(F, "Txt_Sg_Ramal_Ligacao"))
        Assert.Equal("Instalado", Text_Of(F, "Txt_Ds_Situacao_Ramal_Ligacao"))
        Assert.Equal("Cabo 10", Text_Of(F, "Txt_Ds_Material_Almox_Fase"))
        Mod_Query.Create_Job_Upd_Call_Extension()
        Assert.Equal("PA", Wait_For("SELECT `sg_ponto_notavel_1` FROM `falcon`.`ramal_ligacao_dlo` WHERE `id` = 11101", "PA"))
        Assert.Equal("R", Wait_For("SELECT `tipo_instalacao` FROM `falcon`.`ramal_ligacao` WHERE `id` = 11101", "R"))
        ' With no removed connection, the write-off rows take the new header as their parent.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Call_Extension_Dmv(New Clas_Dmv.Dmv_Parameters, New Clas_Dmv.Dmv_Parameters With {.Id_Table = 11101, .Dt_Moviment = Day, .Amount_Unity = 2},
                                                                     Grid(Report_Columns, "id_laudo_almox", 11105, "id_material_origem", 6), Nothing))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        ' MAX is used because the replacement above already wrote a header for 11101.
        Assert.Equal(Str("SELECT MAX(`id`) FROM `falcon`.`ramal_ligacao_dmv` WHERE `id_ramal_ligacao` = 11101"), Str("SELECT MAX(`id_parent`) FROM `falcon`.`ramal_ligacao_laudo_dmv` WHERE `id_laudo_almox` = 11105"))
    End Sub

    <Fact>
    Public Sub Set_Dmv_Call_Extension_Honours_Its_Criterion()
        Connections()
        Dim F = Form_With("Txt_Sg_Ramal_Ligacao")
        Dim Found As Boolean
        ' Connection 11101 is in situation 2, so the criterion situation = 1 excludes it. Nothing
        ' is found and the field stays empty.
        Ui.Run_Answering(Sub() Found = Mod_Query.Set_Dmv_Call_Extension(F, 11101, "", "`id_situacao_ramal_ligacao` = 1"))
        Assert.False(Found)
        Assert.Equal("", Text_Of(F, "Txt_Sg_Ramal_Ligacao"))
    End Sub

    <Fact>
    Public Sub Removal_By_Parameters_Writes_A_Missing_Account_As_Null_And_An_Inexistent_Connection_Is_Deactivated()
        Connections()
        ' Linking unit 11101 to 11102 first lets the removal show that it clears the unit's
        ' connection.
        Db.Exec("UPDATE `falcon`.`un_consumidor_dlo` SET `id_ramal_ligacao` = 11102 WHERE `id` = 11101")
        ' The zone is given but the account is not, so the row must hold '01' and a null account.
        ' A deactivation date in _pat is still expected.
        Dim Old As New Clas_Dmv.Dmv_Parameters With {.Id_Table = 11102, .Id_Unity = 11101, .Dt_Moviment = Day, .Identifier_Zone = "01", .Amount_Unity = 1}
        Dim Ok As Boolean
        Ui.Run_Answering(Sub() Ok = Mod_Query.Add_Call_Extension_Dmv(Old, Nothing, Nothing, Nothing))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("01", Str("SELECT `zona` FROM `falcon`.`ramal_ligacao_dmv` WHERE `id_ramal_ligacao` = 11102"))
        Assert.Null(Str("SELECT `conta` FROM `falcon`.`ramal_ligacao_dmv` WHERE `id_ramal_ligacao` = 11102"))
        Assert.Equal("2024-05-06", Str("SELECT DATE_FORMAT(`dt_desativacao`, '%Y-%m-%d') FROM `falcon`.`ramal_ligacao_pat` WHERE `id` = 11102"))
        Assert.Null(Str("SELECT `id_ramal_ligacao` FROM `falcon`.`un_consumidor_dlo` WHERE `id` = 11101"))
        ' Situation 4 marks connection 11101 INE and sets ativo to 0.
        Ui.Run_Answering(Sub() Ok = Mod_Query.Upd_Call_Extension_Situation(11101, 4, Day))
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal("0", Str("SELECT `ativo` FROM `falcon`.`ramal_ligacao` WHERE `id` = 11101"))
        Assert.Equal("INE", Str("SELECT `sg_situacao_ramal_ligacao` FROM `falcon`.`ramal_ligacao` WHERE `id` = 11101"))
    End Sub

    <Fact>
    Public Sub Load_Call_Extension_Reads_The_Materials_Of_The_View_And_Upd_Changes_The_Loaded_Item()
        Connections()
        ' The loader returns a list whose first item carries the phase material and length seeded
        ' for 11101.
        Dim Loaded = Clas_Call_Extension.Load_Call_Extension(11101)
        Assert.NotNull(Loaded)
        Assert.Equal(15.0, Loaded(0).Id_Material_Warehouse_Phase)
        Assert.Equal("Cabo 10", Loaded(0).Ds_Material_Warehouse_Phase)
        Assert.Equal(30.0, Loaded(0).Vl_Length)
        ' The new acronym is checked on the loaded list item, not in the database.
        Clas_Call_Extension.Upd_Acronym(Loaded, 11101, "RL-X")
        Assert.Equal("RL-X", Loaded(0).Acronym)
    End Sub

End Class
