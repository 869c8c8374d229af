Imports System.Globalization
Imports System.Threading

''' <summary>
''' Asset movements part 3: consumer units, DMV control rows, inspection reports,
''' network lookups, pending clients of the commercial system and SQL run later by server events.
''' </summary>
Public Class Movement3Tests

    ''' <summary>
    ''' Pending-client tests write straight into the linkcenter database, which is set here as the
    ''' integration database name.
    ''' </summary>
    Public Sub New()
        Db.Open()
        Clas_Main.Integracao.BD_LinkCenter = "linkcenter"
    End Sub

    ''' <summary>Waits (at most 15 s) until the query gives the value and no one-shot job event is left.</summary>
    Private Shared Function Wait_For(ByVal Sql As String, ByVal Expected As Object) As Boolean
        ' The deadline is 15 seconds from the start; polling every 250 ms gives about 60 tries.
        Dim Limit As Date = Now.AddSeconds(15)
        Do
            ' Both sides are compared as strings, so a numeric 0 from the query equals an expected
            ' 0 or "0". The escaped underscores make LIKE match them literally, and the value only
            ' counts once no job_tup_ event is left.
            If Object.Equals(Convert.ToString(Db.Scalar(Sql)), Convert.ToString(Expected)) AndAlso
               CLng(Db.Scalar("SELECT COUNT(*) FROM information_schema.EVENTS WHERE EVENT_NAME LIKE 'job\_tup\_%'")) = 0 Then Return True
            Thread.Sleep(250)
        Loop While Now < Limit
        ' Running out of time returns False, so the calling assert fails instead of hanging.
        Return False
    End Function

    ''' <summary>
    ''' Builds consumer unit Id. Situation sets both the situation id and the position id, so tests
    ''' can start the unit in a known state.
    ''' </summary>
    Private Shared Sub New_Consumer_Unit(ByVal Id As Integer, Optional ByVal Situation As Integer = 1)
        ' Earlier history rows of the unit are removed, so row counts start at zero.
        Db.Exec("DELETE FROM `falcon`.`un_consumidor_dmv` WHERE `id_un_consumidor` = " & Id)
        ' REPLACE lets reruns overwrite the same id. Zona 123, livro 45 and conta 678901 later
        ' appear together as 12345678901.
        Db.Exec("REPLACE INTO `falcon`.`un_consumidor` (`id`, `descricao`, `zona`, `livro`, `conta`, `id_situacao_un_consumidor`, `id_posicao_un_consumidor`, `dt_conexao`) " &
                "VALUES (" & Id & ", 'Casa " & Id & "', '123', '45', '678901', " & Situation & ", " & Situation & ", '2020-02-03 10:00:00')")
        Db.Exec("REPLACE INTO `falcon`.`un_consumidor_dlo` (`id`) VALUES (" & Id & ")")
        ' Regions 31 and 32 and movement type 4 are lookup rows. The history rows read their
        ' siglas and descriptions from them, as the Sul and RET checks below show.
        Db.Exec("REPLACE INTO `falcon`.`regiao` (`id`, `sigla`, `descricao`) VALUES (31, 'NOR', 'Norte'), (32, 'SUL', 'Sul')")
        Db.Exec("REPLACE INTO `falcon`.`tipo_unc_movimento` (`id`, `sigla`, `descricao`) VALUES (4, 'RET', 'Retirada')")
    End Sub

    ' ---- consumer unit ----

    <Fact>
    Public Sub Add_Un_Consumer_Dmv_Install_Writes_History_And_Turns_The_Unit_On()
        ' The unit starts in situation 2, so the change to 1 below comes from the install.
        New_Consumer_Unit(9101, 2)
        Dim P As New Clas_Dmv.Dmv_Parameters With {.Rule_Mov = Clas_Objetos.CO_Rule_Mov_Eq_Install, .Id_Table = 9101, .Ds_Table = "Casa 9101",
            .Dt_Moviment = #2024-03-05 09:30:00#, .Id_Type_Unc_Movement = 4, .Sg_Type_Unc_Movement = "RET", .Ds_Type_Unc_Movement = "Retirada",
            .Id_Region = 31, .Sg_Region = "NOR", .Ds_Region = "Norte", .Identifier_Zone = "123", .Identifier_Book = "45", .Identifier_Account = "678901",
            .Id_Situation_Table = 2, .Sg_Situation_Table = "DES", .Ds_Situation_Table = "Desligada", .Observation = "d'Ávila"}
        Assert.True(Mod_Query.Add_Un_consumer_Dmv(P))
        ' The joined zona, livro and conta are followed by the situation 2 given in the
        ' parameters, giving 123456789012.
        Assert.Equal("123456789012", CStr(Db.Scalar("SELECT CONCAT(`zlc`, `id_situacao_un_consumidor`) FROM `falcon`.`un_consumidor_dmv` WHERE `id_un_consumidor` = 9101")))
        ' The observation and the user description both hold apostrophes and must come back
        ' intact.
        Assert.Equal("d'Ávila|Tester O'Neil", CStr(Db.Scalar("SELECT CONCAT(`observacao`, '|', `ds_usuario`) FROM `falcon`.`un_consumidor_dmv` WHERE `id_un_consumidor` = 9101")))
        ' The install rule sets the unit's situation and position to 1, described as Ligada.
        Assert.Equal("1|Ligada|1|Ligada", CStr(Db.Scalar("SELECT CONCAT_WS('|', `id_situacao_un_consumidor`, `ds_situacao_un_consumidor`, `id_posicao_un_consumidor`, `ds_posicao_un_consumidor`) FROM `falcon`.`un_consumidor` WHERE `id` = 9101")))
    End Sub

    <Fact>
    Public Sub Removal_Stamps_The_Turn_Off_Date_Whether_Temporary_Or_Deactivated()
        New_Consumer_Unit(9102)
        ' Only the rule, the unit id and the date are given.
        Dim P As New Clas_Dmv.Dmv_Parameters With {.Rule_Mov = Clas_Objetos.CO_Rule_Mov_Eq_Remove, .Id_Table = 9102, .Dt_Moviment = #2024-03-06 08:00:00#}
        Assert.True(Mod_Query.Add_Un_consumer_Dmv(P))
        ' The removal sets situation and position to 5 and stamps dt_desligamento with the
        ' movement date.
        Assert.Equal("5|5|2024-03-06", CStr(Db.Scalar("SELECT CONCAT_WS('|', `id_situacao_un_consumidor`, `id_posicao_un_consumidor`, DATE(`dt_desligamento`)) FROM `falcon`.`un_consumidor` WHERE `id` = 9102")))
        ' The older overload: turning off with deactivation records the unit as it was, then disables it.
        New_Consumer_Unit(9103)
        ' This overload takes the unit id, date, rule, movement type 4, a deactivation flag set to
        ' True, regions 31 and 32, and an observation.
        Assert.True(Mod_Query.Add_Un_consumer_Dmv(9103, #2024-03-07 08:00:00#, Clas_Objetos.CO_Rule_Mov_Un_Consumer_Turn_Off, 4, True, 31, 32, "obs"))
        ' Turning off with deactivation sets situation 3 and stamps both the turn-off date and the
        ' deactivation date with the movement date.
        Assert.Equal("3|2024-03-07|2024-03-07", CStr(Db.Scalar("SELECT CONCAT_WS('|', `id_situacao_un_consumidor`, DATE(`dt_desligamento`), DATE(`dt_desativacao`)) FROM `falcon`.`un_consumidor` WHERE `id` = 9103")))
        ' The history row holds region 32 with its description, the unit's earlier situation 1,
        ' the sigla of movement type 4 and the unit description.
        Assert.Equal("32|Sul|1|Ligada|RET|Casa 9103", CStr(Db.Scalar("SELECT CONCAT_WS('|', `id_regiao`, `ds_regiao`, `id_situacao_un_consumidor`, `ds_situacao_un_consumidor`, `sg_tipo_unc_movimento`, `ds_un_consumidor`) FROM `falcon`.`un_consumidor_dmv` WHERE `id_un_consumidor` = 9103")))
        ' An unknown rule writes nothing and still reports success.
        Assert.True(Mod_Query.Add_Un_consumer_Dmv(9103, #2024-03-08#, "Outro", 4, False, 31, 32))
        ' The one history row from the turn-off is all there is, so the unknown rule added none.
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`un_consumidor_dmv` WHERE `id_un_consumidor` = 9103")))
    End Sub

    <Fact>
    Public Sub Set_Dmv_Un_Consumer_Fills_The_Form_By_Id_And_Criterion()
        New_Consumer_Unit(9104)
        ' The five text boxes are added in the order their values are joined below.
        Using Frm As New Form
            For Each Name As String In {"Txt_Id_Un_Consumidor", "Txt_Zona", "Txt_Livro", "Txt_Conta", "Txt_Ds_Un_Consumidor"}
                Frm.Controls.Add(New TextBox With {.Name = Name})
            Next
            ' The unit is found by id and the extra criterion, and its id, zona, livro, conta and
            ' description fill the boxes of the same names.
            Assert.True(Mod_Query.Set_Dmv_Un_Consumer(Frm, 9104, "`zona` = '123'"))
            Assert.Equal("9104|123|45|678901|Casa 9104", String.Join("|", Frm.Controls.Cast(Of Control).Select(Function(C) C.Text)))
            ' A criterion that excludes the unit gives False.
            Assert.False(Mod_Query.Set_Dmv_Un_Consumer(Frm, 9104, "`zona` = '999'"))
        End Using
    End Sub

    ' ---- DMV control rows ----

    <Fact>
    Public Sub Add_Control_Dmv_Keeps_One_Row_Per_Record_And_Upd_Situation_Rewrites_Its_Situation()
        ' Control rows for record 9201 are cleared, and estorno type 1 and PAT 61 are set up for
        ' the description lookups.
        Db.Exec("DELETE FROM `falcon`.`controle_dmv` WHERE `id_dmv` = 9201")
        Db.Exec("REPLACE INTO `falcon`.`tipo_estorno_dmv` (`id`, `sigla`, `descricao`) VALUES (1, 'ERR', 'Erro de cadastro')")
        Db.Exec("REPLACE INTO `falcon`.`pat` (`id`, `descricao`) VALUES (61, 'PAT 61')")
        ' The table name is passed with backticks here and without them next. Both calls land on
        ' one row, and ds_dmv is stored without backticks.
        Assert.True(Mod_Query.Add_Control_Dmv(9201, "`un_consumidor_dmv`", 1, 0, "primeira"))
        ' The second call sets situation 2, estorno type 1, PAT 61 and a new observation on the
        ' existing row.
        Assert.True(Mod_Query.Add_Control_Dmv(9201, "un_consumidor_dmv", 2, 1, "it's reversed", 61))
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`controle_dmv` WHERE `id_dmv` = 9201")))
        ' Situation 2 is written as EST, Estorno, and the estorno and PAT descriptions are copied
        ' from their tables.
        Assert.Equal("un_consumidor_dmv|2|EST|Estorno|Erro de cadastro|PAT 61|it's reversed", CStr(Db.Scalar("SELECT CONCAT_WS('|', `ds_dmv`, `id_tipo_situacao_dmv`, `sg_tipo_situacao_dmv`, `ds_tipo_situacao_dmv`, `ds_tipo_estorno_dmv`, `ds_pat`, `observacao`) FROM `falcon`.`controle_dmv` WHERE `id_dmv` = 9201")))
        Dim Id As Long = CLng(Db.Scalar("SELECT `id` FROM `falcon`.`controle_dmv` WHERE `id_dmv` = 9201"))
        ' Situation 4 rewrites the sigla and description as CAN, Cancelamento.
        Assert.True(Mod_Query.Upd_Situation_Tables_Dmv("`controle_dmv`", Id, 4))
        Assert.Equal("4|CAN|Cancelamento", CStr(Db.Scalar("SELECT CONCAT_WS('|', `id_tipo_situacao_dmv`, `sg_tipo_situacao_dmv`, `ds_tipo_situacao_dmv`) FROM `falcon`.`controle_dmv` WHERE `id` = " & Id)))
        Assert.True(Mod_Query.Upd_Situation_Tables_Dmv("controle_dmv", Id, 0))
        ' Situation 0 matches no situation, so its sigla is left NULL.
        Assert.True(IsDBNull(Db.Scalar("SELECT `sg_tipo_situacao_dmv` FROM `falcon`.`controle_dmv` WHERE `id` = " & Id)))
        ' A table without the situation columns is reported, not thrown.
        Ui.Run_Answering(Sub() Assert.False(Mod_Query.Upd_Situation_Tables_Dmv("configuracoes", 1, 1)))
        ' The message names the column the table lacks.
        Assert.Contains(Ui.Messages, Function(M) M.Contains("id_tipo_situacao_dmv"))
    End Sub

    ' ---- inspection report of a removal ----

    <Fact>
    Public Sub Add_Laudo_Writes_Report_Lines_And_Links_The_Movement_Row()
        ' The distribuidora marked padrao 1 and the collaborator tied to id_user 7 supply the
        ' distributor and sector fields of the report.
        Db.Exec("REPLACE INTO `falcon`.`distribuidora` (`id`, `sigla`, `descricao`, `padrao`) VALUES (3, 'CEL', 'Celesta', 1)")
        Db.Exec("REPLACE INTO `falcon`.`colaborador` (`id`, `sigla`, `descricao`, `id_user`, `id_setor`, `sg_setor`, `ds_setor`) VALUES (8, 'TON', 'Tester', 7, 2, 'OPE', 'Operação')")
        ' The movement row starts with no report linked.
        Db.Exec("REPLACE INTO `falcon`.`eq_medidor_dmv` (`id`, `id_laudo`) VALUES (9301, NULL)")
        ' Three materials are passed with their descriptions. The one with id 0 is expected to be
        ' skipped, and Nr_Serie and Ctrl_Par go onto the lines and the header.
        Dim Id_Laudo As Double = Mod_Query.Add_Laudo("`eq_medidor_dmv`", 9301, #2024-04-02#, 77, "Laudo 77", "Queimado", "",
                                                     New Double() {501, 0, 502}, New String() {"Medidor A", "nada", "Medidor B"}, 2, Nr_Serie:="SN-1", Ctrl_Par:=True)
        Assert.True(Id_Laudo > 0)
        ' The header holds the date, the distributor, the collaborator, the sector, almox id 77,
        ' the opinion, ctrl_par 1 and origin sigla F for this movement table.
        Assert.Equal("2024-04-02|CEL|Tester|OPE|77|Queimado|1|F", CStr(Db.Scalar("SELECT CONCAT_WS('|', `dt_laudo`, `sg_distribuidora`, `ds_colaborador`, `sg_setor`, `id_laudo_almox`, `parecer`, `ctrl_par`, `sg_tipo_laudo_origem`) FROM `falcon`.`laudo` WHERE `id` = " & Id_Laudo)))
        ' Only materials 501 and 502 become lines, in that order, each with destination REC and
        ' serial SN-1.
        Assert.Equal("501 Medidor A REC SN-1,502 Medidor B REC SN-1", CStr(Db.Scalar("SELECT GROUP_CONCAT(CONCAT_WS(' ', `id_material_almox`, `ds_material_almox`, `sg_tipo_laudo_destino`, `nr_serie`) ORDER BY `id`) FROM `falcon`.`laudo_det` WHERE `id_laudo` = " & Id_Laudo)))
        ' The movement row is linked to the new report through id_laudo.
        Assert.Equal(Id_Laudo, CDbl(Db.Scalar("SELECT `id_laudo` FROM `falcon`.`eq_medidor_dmv` WHERE `id` = 9301")))
        Dim Origins As New Dictionary(Of String, Double)
        ' Every other movement table gets a report with no materials, and each report id is kept
        ' under its table name.
        For Each T As String In {"ponto_notavel_dmv", "conjunto_medicao_dmv", "eq_regulador_dmv", "eq_compensador_reativo_dmv", "ramal_ligacao_dmv"}
            Db.Exec("REPLACE INTO `falcon`.`" & T & "` (`id`) VALUES (9301)")
            Origins(T) = Mod_Query.Add_Laudo(T, 9301, #2024-04-02#, 0, "", "", "", New Double() {}, New String() {}, 1)
        Next
        ' The table comment and table reference caches are loaded before the origin lookups, which
        ' read from them.
        Mod_Structure_Table.Init_Thread_Table_Comment()
        Mod_Structure_Table.Init_Thread_Table_Referenced()
        ' The origin table is found from the report id alone; backticks are stripped before
        ' comparing.
        Assert.Equal("eq_medidor_dmv", Mod_Query.Get_Table_Name_Origin_Laudo(Id_Laudo).Replace("`", ""))
        Assert.All(Origins, Sub(O) Assert.Equal(O.Key, Mod_Query.Get_Table_Name_Origin_Laudo(O.Value).Replace("`", "")))
        ' The origin is also described by its table comment: Medidor for meters, Ramal de Ligação
        ' for connection lines.
        Assert.Equal("Medidor", Mod_Query.Get_Table_Comment_Origin_Laudo(Id_Laudo))
        Assert.Equal("Ramal de Ligação", Mod_Query.Get_Table_Comment_Origin_Laudo(Origins("ramal_ligacao_dmv")))
        ' An unknown report id gives an empty name.
        Assert.Equal("", Mod_Query.Get_Table_Name_Origin_Laudo(-1))
    End Sub

    ' ---- network lookups ----

    <Fact>
    Public Sub Positions_Substation_Feeder_And_Units_Are_Found_Through_Segments_Then_Connections_Then_Units()
        Db.Exec("DELETE FROM `falcon`.`segmento_media_tensao` WHERE `id` IN (9401, 9402)")
        Db.Exec("DELETE FROM `falcon`.`segmento_baixa_tensao` WHERE `id` = 9401")
        Db.Exec("DELETE FROM `falcon`.`ramal_ligacao` WHERE `id` = 9401")
        Db.Exec("DELETE FROM `falcon`.`un_transformador` WHERE `id` = 9401")
        ' Medium-voltage segment 9401 runs from point 94010 at position 1 to 94011 at position 3,
        ' under substation 5, feeder 51 and disconnector 701.
        Db.Exec("INSERT INTO `falcon`.`segmento_media_tensao` (`id`, `id_ponto_notavel_1`, `posicao_1`, `id_ponto_notavel_2`, `posicao_2`, `id_subestacao`, `id_alimentador`, `id_un_seccionador`) VALUES (9401, 94010, 1, 94011, 3, 5, 51, 701)")
        ' The low-voltage segment ends at 94013, position 4, and names transformer 0. The
        ' connection line below starts at that same point and names transformer 802.
        Db.Exec("INSERT INTO `falcon`.`segmento_baixa_tensao` (`id`, `id_ponto_notavel_1`, `posicao_1`, `id_ponto_notavel_2`, `posicao_2`, `id_subestacao`, `id_alimentador`, `id_un_transformador`) VALUES (9401, 94012, 2, 94013, 4, 6, 61, 0)")
        Db.Exec("INSERT INTO `falcon`.`ramal_ligacao` (`id`, `id_ponto_notavel_1`, `posicao_1`, `id_ponto_notavel_2`, `posicao_2`, `id_subestacao`, `id_alimentador`, `id_un_transformador`, `id_situacao_ramal_ligacao`) VALUES (9401, 94013, 4, 94014, 1, 6, 61, 802, 3)")
        ' Transformer unit 9401 stands on point 94015 at position 2, under substation 7 and feeder
        ' 71, with installation code TR-9401.
        Db.Exec("INSERT INTO `falcon`.`un_transformador` (`id`, `instalacao`, `id_ponto_notavel`, `posicao`, `id_subestacao`, `id_alimentador`, `id_tipo_transformador`) VALUES (9401, 'TR-9401', 94015, 2, 7, 71, 3)")
        ' 94011 is the second end of the segment, so its position is 3.
        Assert.Equal(3, Mod_Query.Get_Position_Medium_Voltage_Segment(94011.0R))
        Assert.Equal(3, Mod_Query.Get_Position_Medium_Voltage_Segment(701L, 94011L))
        Assert.Equal(4, Mod_Query.Get_Position_Low_Voltage_Segment(94013.0R))
        ' The Double argument looks up by notable point and the Long argument by unit id, and both
        ' give position 2.
        Assert.Equal(2, Mod_Query.Get_Position_Transformer_Unit(94015.0R))
        Assert.Equal(2, Mod_Query.Get_Position_Transformer_Unit(9401L))
        ' Point 94011 with position 3 gives substation 5; position 1 does not match that end and
        ' gives 0.
        Assert.Equal(5L, Mod_Query.Get_Id_Substation_In_Notable_Point(94011, 3))
        Assert.Equal(0L, Mod_Query.Get_Id_Substation_In_Notable_Point(94011, 1))
        ' 94014 appears only on the connection line, at position 1, and position 0 still finds it,
        ' giving substation 6.
        Assert.Equal(6L, Mod_Query.Get_Id_Substation_In_Notable_Point(94014, 0))
        Assert.Equal(61L, Mod_Query.Get_Id_Feeder_In_Notable_Point(94014, 0, 6))
        ' The low-voltage segment at 94013 holds transformer 0, and 802 comes from the connection
        ' line.
        Assert.Equal(802L, Mod_Query.Get_Id_Un_Transformer_In_Notable_Point(94013, 4, 6, 61))
        ' 94015 lies only under the transformer unit, so the unit's own id 9401 is returned.
        Assert.Equal(9401L, Mod_Query.Get_Id_Un_Transformer_In_Notable_Point(94015, 0, 7, 71))
        Assert.Equal(701L, Mod_Query.Get_Id_Un_Seccionador_In_Segment_Medium_Voltage_In_Notable_Point(94010, 1, 5, 51))
        Assert.Equal(9401L, Mod_Query.Get_Id_Un_Transformer_By_Installation("TR-9401"))
        ' TR-9401 is a transformer code, so the disconnector lookup gives 0.
        Assert.Equal(0L, Mod_Query.Get_Id_Un_Disconnector_By_Installation("TR-9401"))
        Assert.Equal(3L, Mod_Query.Get_Call_Extension_Situation(9401))
        Assert.Equal(13L, Mod_Query.Get_Id_Type_Phase_Connection_In_Poles(1))
    End Sub

    <Fact>
    Public Sub Phases_Wires_Conductors_Layers_And_Notable_Points_Come_From_Their_Tables()
        ' Connection type 9501 has 3 phases and 4 wires.
        Db.Exec("REPLACE INTO `falcon`.`tipo_fase_conexao` (`id`, `sigla`, `qt_fases`, `qt_fios`) VALUES (9501, 'ABCN', 3, 4)")
        Dim Box As New TextBox With {.Name = "Txt_Id_Tipo_Fase_Conexao", .Text = "9501"}
        Assert.Equal(3, Mod_Query.Get_Number_Phases(Box))
        Assert.Equal(4, Mod_Query.Get_Number_Strip(Box))
        ' The same name on a Label gives 0, so the id is only read from a TextBox.
        Assert.Equal(0, Mod_Query.Get_Number_Phases(New Label With {.Name = "Txt_Id_Tipo_Fase_Conexao", .Text = "9501"}))
        Assert.Equal(4, Clas_Pad_Pesq.Get_Qtd_Fios_Tipo_Fase_Conexao(9501))
        ' A negative type id matches nothing and gives 0.
        Assert.Equal(0, Clas_Pad_Pesq.Get_Qtd_Fases_Tipo_Fase_Conexao(-9501))
        Db.Exec("REPLACE INTO `falcon`.`condutor_geometria` (`id`, `fator_fase`, `fator_neutro`) VALUES (9501, 1, 1)")
        Db.Exec("REPLACE INTO `falcon`.`condutor_formacao` (`id`, `fator_fase`, `fator_neutro`) VALUES (9501, 1, 0), (9502, 1, 1)")
        ' Conductor 9501 uses formation 9501, whose neutral factor is 0, with conversion factors
        ' 0.5 and 0.25. Conductor 9502 uses formation 9502, whose neutral factor is 1.
        Db.Exec("REPLACE INTO `falcon`.`segmento_condutor` (`id`, `id_condutor_geometria`, `id_condutor_formacao`, `vl_fator_conversao_fase`, `vl_fator_conversao_neutro`) VALUES (9501, 9501, 9501, 0.5, 0.25), (9502, 9501, 9502, 1, 1)")
        ' Over a length of 100, conductor 9501 counts only its 3 phase wires, giving 300.
        ' Conductor 9502 also counts the neutral, giving 4 times 100, which is 400.
        Assert.Equal(300.0R, Clas_Objetos.Get_Total_Length(9501, 4, 3, 100))
        Assert.Equal(400.0R, Clas_Objetos.Get_Total_Length(9502, 4, 3, 100))
        ' Three phases times factor 0.5 times length 100 gives 150.
        Assert.Equal(150.0R, Clas_Objetos.Get_Kilo_Conductor_Phase(9501, 3, 0.5, 100))
        ' Formation 9501 has no neutral, so the result is 0; conductor 9502 gives 0.5 times 100,
        ' which is 50.
        Assert.Equal(0.0R, Clas_Objetos.Get_Kilo_Conductor_Neutral(9501, 0.5, 100))
        Assert.Equal(50.0R, Clas_Objetos.Get_Kilo_Conductor_Neutral(9502, 0.5, 100))
        ' Both values start at -1, so factors left unwritten would show.
        Dim Phase As Double = -1, Neutral As Double = -1
        Mod_Query.Let_Factor_conversion(9501, Phase, Neutral)
        ' The invariant culture keeps a dot as the decimal separator in the expected text.
        Assert.Equal("0.5|0.25", Phase.ToString(CultureInfo.InvariantCulture) & "|" & Neutral.ToString(CultureInfo.InvariantCulture))
        Db.Exec("REPLACE INTO `falcon`.`cnf_layer` (`id`, `table_layer`) VALUES (9501, 'ponto_notavel')")
        Assert.Equal("ponto_notavel", Mod_Query.Get_Table_Layer_Cnf_Layer(9501))
        ' Point 9501 has type 15 and point 9502 type 1, and the relation row links 9502 to 9501.
        Db.Exec("REPLACE INTO `falcon`.`ponto_notavel` (`id`, `id_tipo_ponto_notavel`, `r_nox`, `r_noy`) VALUES (9501, 15, 650100.5, 7000200.25), (9502, 1, 650101, 7000201)")
        Db.Exec("DELETE FROM `falcon`.`ponto_notavel_rel` WHERE `id_ponto_notavel_1` = 9502")
        Db.Exec("INSERT INTO `falcon`.`ponto_notavel_rel` (`id_ponto_notavel_1`, `id_ponto_notavel_2`) VALUES (9502, 9501)")
        ' Point 9502 resolves to 9501 through the relation row.
        Assert.Equal(9501.0R, Mod_Principal.Get_Ponto_Notavel(9502))
        ' Unknown id 9999 with the coordinates of 9501 resolves to 9501 by position.
        Assert.Equal(9501.0R, Mod_Principal.Get_Ponto_Notavel(9999, 650100.5, 7000200.25))
        ' Unknown id 9999 without coordinates gives 0.
        Assert.Equal(0.0R, Mod_Principal.Get_Ponto_Notavel(9999))
        ' Point 9501, of type 15, is reported virtual; point 9502, of type 1, is not.
        Assert.True(Mod_Principal.Get_Tipo_Ponto_Notavel_Virtual(9501))
        Assert.False(Mod_Principal.Get_Tipo_Ponto_Notavel_Virtual(9502))
    End Sub

    ' ---- pending clients of the commercial system ----

    <Fact>
    Public Sub Upd_Clients_Pending_Marks_The_Client_And_The_Commercial_Unit_When_The_Event_Runs()
        ' Client 9601 starts unchecked with no id_falcon, and its commercial unit and its
        ' deactivation row (meter 11, connection 12) start the same way.
        Db.Exec("REPLACE INTO `falcon`.`clientes_pendentes` (`id`, `descricao`, `verifica`, `id_falcon`) VALUES (9601, 'Cliente', 0, NULL)")
        Db.Exec("REPLACE INTO `linkcenter`.`uc` (`id`, `id_falcon`) VALUES (9601, NULL)")
        Db.Exec("REPLACE INTO `falcon`.`clientes_pendentes_desativacao` (`id`, `id_eq_medidor`, `id_ramal_ligacao`, `dt_movimento`, `verifica`) VALUES (9601, 11, 12, '2024-05-06 07:08:09', 0)")
        Ui.Run_Answering(Sub()
                             Mod_Query.Upd_Clients_Pending(9601, 4242)
                             Mod_Query.Upd_Clients_Pending_Disable(9601, 11, 12, #2024-05-06 07:08:09#)
                         End Sub)
        ' No message means both calls were accepted without error.
        Assert.Empty(Ui.Messages)
        ' The updates are applied later by an event, so the test waits. Both the client and the
        ' commercial unit must get id_falcon 4242, and both the client and the deactivation row
        ' must get verifica 1.
        Assert.True(Wait_For("SELECT CONCAT_WS('|', `p`.`verifica`, `p`.`id_falcon`, `u`.`id_falcon`, `d`.`verifica`) FROM `falcon`.`clientes_pendentes` `p` JOIN `linkcenter`.`uc` `u` ON `u`.`id` = `p`.`id` JOIN `falcon`.`clientes_pendentes_desativacao` `d` ON `d`.`id` = `p`.`id` WHERE `p`.`id` = 9601", "1|4242|4242|1"))
    End Sub

    <Fact>
    Public Sub Two_Pending_Clients_Marked_Back_To_Back_Are_Both_Updated()
        Db.Exec("REPLACE INTO `falcon`.`clientes_pendentes` (`id`, `descricao`, `verifica`, `id_falcon`) VALUES (9605, 'Um', 0, NULL), (9606, 'Dois', 0, NULL)")
        Db.Exec("REPLACE INTO `linkcenter`.`uc` (`id`, `id_falcon`) VALUES (9605, NULL), (9606, NULL)")
        Ui.Run_Answering(Sub()
                             Mod_Query.Upd_Clients_Pending(9605, 4245)
                             Mod_Query.Upd_Clients_Pending(9606, 4246)
                         End Sub)
        Assert.Empty(Ui.Messages)
        ' Both values must arrive, so the second scheduled update cannot cancel the first.
        Assert.True(Wait_For("SELECT GROUP_CONCAT(`id_falcon` ORDER BY `id`) FROM `linkcenter`.`uc` WHERE `id` IN (9605, 9606)", "4245,4246"))
    End Sub

    <Fact>
    Public Sub Pending_Meter_Swaps_And_Connections_Are_Found_And_Unchecked_Back()
        Dim Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' With pt-BR, dates in the messages read as dd/MM/yyyy; the original culture is restored
        ' in Finally.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
        Try
            Db.Exec("DELETE FROM `falcon`.`clientes_medidores_pendentes` WHERE `id` = 9602 OR `id_eq_medidor_old` = 9612")
            Db.Exec("DELETE FROM `falcon`.`clientes_pendentes` WHERE `id_eq_medidor` IN (9612, 9613)")
            ' The pending swap 9602 moves from old meter 9612 to new meter 9611 on 2024-05-20 at
            ' 08:00.
            Db.Exec("INSERT INTO `falcon`.`clientes_medidores_pendentes` (`id`, `id_eq_medidor_new`, `id_eq_medidor_old`, `dt_movimento`, `zlc`, `verifica`) VALUES (9602, 9611, 9612, '2024-05-20 08:00:00', '12345678901', 0)")
            ' For a date on the same day, the pending row's own time is returned; on another day,
            ' the given date comes back as passed.
            Assert.Equal(#2024-05-20 08:00:00#, Mod_Query.Get_Clients_Meterage_Pending_Dt_Moviment(9602, 9611, 9612, #2024-05-20 14:30:00#))
            Assert.Equal(#2024-05-21 14:30:00#, Mod_Query.Get_Clients_Meterage_Pending_Dt_Moviment(9602, 9611, 9612, #2024-05-21 14:30:00#))
            ' A later date finds the pending swap that uses meter 9612 as its old meter.
            Dim Text As String = Mod_Query.Get_Clients_Pending_Eq_Medidor_Dependent(9612, #2024-05-25#)
            Assert.Contains("medidor pendente", Text)
            ' The ZLC 12345678901 is shown split three, two and six digits, and the date in the
            ' pt-BR format.
            Assert.Contains("Z.L.C.: 123.45.678901" & vbNewLine & "Data: 20/05/2024", Text)
            ' Midnight of 2024-05-20 is earlier than the 08:00 swap, so nothing is reported.
            Assert.Equal("", Mod_Query.Get_Clients_Pending_Eq_Medidor_Dependent(9612, #2024-05-20#))
            Db.Exec("INSERT INTO `falcon`.`clientes_pendentes` (`id`, `zlc`, `id_eq_medidor`, `dt_conexao`, `verifica`) VALUES (9603, '98765432109', 9613, '2024-05-10', 0)")
            ' A pending new connection that uses meter 9613 and is dated before the given date is
            ' reported with its own ZLC and date.
            Assert.Contains("ligação nova pendente anterior a essa que utiliza o mesmo medidor." & vbNewLine & "Z.L.C.: 987.65.432109" & vbNewLine & "Data: 10/05/2024", Mod_Query.Get_Clients_Pending_Eq_Medidor_Dependent(9613, #2024-05-25#))
            ' The swap is first marked checked, so the change back to 0 can be observed.
            Db.Exec("UPDATE `falcon`.`clientes_medidores_pendentes` SET `verifica` = 1 WHERE `id` = 9602")
            Ui.Run_Answering(Sub() Mod_Query.Upd_Clients_Meterage_Pending(9602, 9611, 9612, #2024-05-20 08:00:00#, False))
            ' With False the swap returns to verifica 0 once the event has run; Wait_For compares
            ' the 0 as text.
            Assert.True(Wait_For("SELECT `verifica` FROM `falcon`.`clientes_medidores_pendentes` WHERE `id` = 9602", 0))
        Finally
            Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub Set_Fields_Controls_Clients_Pending_Fills_A_New_Consumer_Unit_Form_Without_The_Id()
        Db.Exec("REPLACE INTO `falcon`.`clientes_pendentes` (`id`, `descricao`, `zlc`, `dt_cadastro`) VALUES (9604, 'Maria', '11122333333', '2024-01-02')")
        ' The table structure cache is loaded first for the field mapping.
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Using Frm As New Form With {.Text = "Unidade consumidora"}
            ' The id box starts at 0, so it can be told apart from a copied client id.
            Dim Id As New TextBox With {.Name = "Txt_Id", .Text = "0"}
            Dim Ds As New TextBox With {.Name = "Txt_Descricao"}
            Dim Zlc As New TextBox With {.Name = "Txt_Zlc"}
            Frm.Controls.AddRange({Id, Ds, Zlc})
            ' Result starts at -2, so a call that never set it would fail the check.
            Dim Result As Integer = -2
            Ui.Run_Answering(Sub() Result = Clas_Objetos.Set_Fields_Controls_Clients_Pending_To_Un_Consumidor(Frm, {Id, Ds, Zlc}, "clientes_pendentes", 9604, "", "Geral", "falcon"))
            Assert.Equal(1, Result)
            ' The id box is emptied instead of receiving 9604, while the description and ZLC are
            ' copied from the client row.
            Assert.Equal("|Maria|11122333333", Id.Text & "|" & Ds.Text & "|" & Zlc.Text)
        End Using
    End Sub

    ' ---- deferred SQL ----

    <Fact>
    Public Sub Execute_Job_Runs_The_Statements_When_The_Event_Fires()
        Db.Exec("REPLACE INTO `falcon`.`regiao` (`id`, `sigla`, `descricao`) VALUES (9701, 'J', 'antes')")
        ' Two statements separated by a semicolon and a line break are passed with a capitalised
        ' table name in backticks.
        Mod_Query.Execute_Job("UPDATE `falcon`.`regiao` SET `descricao` = 'depois' WHERE `id` = 9701;" & vbCrLf &
                              "UPDATE `falcon`.`regiao` SET `sigla` = 'JJ' WHERE `id` = 9701;", "`Regiao`")
        ' The first statement has not run yet right after the call, so the statements are deferred
        ' to an event.
        Assert.Equal("antes", CStr(Db.Scalar("SELECT `descricao` FROM `falcon`.`regiao` WHERE `id` = 9701")))
        ' Once the event has run and gone, both statements have applied.
        Assert.True(Wait_For("SELECT CONCAT(`sigla`, `descricao`) FROM `falcon`.`regiao` WHERE `id` = 9701", "JJdepois"))
        ' An empty query creates no event.
        Mod_Query.Execute_Job("  ", "regiao")
        ' Blank SQL leaves no event named for the regiao table.
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM information_schema.EVENTS WHERE EVENT_NAME LIKE 'job\_tup\_regiao%'")))
    End Sub

End Class
