''' <summary>Business rules: access profile, asset validations and messages, codes and criteria, current flow, calculations.</summary>
Public Class BusinessRulesTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so this opens the test database
    ''' before each test. Each test seeds its own rows and does not rely on another test having run
    ''' first.
    ''' </summary>
    Public Sub New()
        Db.Open()
    End Sub

    <Fact>
    Public Sub Access_Profile_Rule_Is_Read_For_The_User_Profile_And_Movements_Follow_Its_Flags()
        ' Deleting the user's row before inserting it keeps the insert from colliding with a row
        ' left by an earlier run. The same delete-then-insert pattern is used throughout this
        ' class.
        Db.Exec("DELETE FROM `falcon`.`cnf_user_access_profile` WHERE `id_user` = 7")
        Db.Exec("INSERT INTO `falcon`.`cnf_user_access_profile` (`id_user`, `id_profile`, `vl_rules`) VALUES (7, 3, 42)")
        ' Menu_Profile and the Rule_* flags live on a shared user object that other tests also
        ' see. The Finally block puts the profile back and clears the two flags this test sets to
        ' True.
        Dim Saved = Clas_Main.Usuario.Menu_Profile
        Try
            Clas_Main.Usuario.Menu_Profile = 3
            Assert.Equal(42, Mod_Business_Rules.Get_Rule_Acess_Profile())
            ' No row is inserted for profile 4, yet the expected rule value is 19 rather than the
            ' 42 stored for profile 3. This shows the lookup follows the current profile, not the
            ' user's inserted row.
            Clas_Main.Usuario.Menu_Profile = 4
            Assert.Equal(19, Mod_Business_Rules.Get_Rule_Acess_Profile())

            ' Each flag governs one movement constant: Include governs install, Remove governs
            ' remove, Replace governs replace. A movement name outside these three, such as
            ' "Emprestar", is expected to be rejected whatever the flags are.
            Clas_Main.Usuario.Rule_Include = True
            Clas_Main.Usuario.Rule_Remove = False
            Clas_Main.Usuario.Rule_Replace = True
            Assert.True(Mod_Business_Rules.IsValid_Acess_Profile_Mov(Clas_Objetos.CO_Rule_Mov_Eq_Install))
            Assert.False(Mod_Business_Rules.IsValid_Acess_Profile_Mov(Clas_Objetos.CO_Rule_Mov_Eq_Remove))
            Assert.True(Mod_Business_Rules.IsValid_Acess_Profile_Mov(Clas_Objetos.CO_Rule_Mov_Eq_Replace))
            Assert.False(Mod_Business_Rules.IsValid_Acess_Profile_Mov("Emprestar"))
        Finally
            Clas_Main.Usuario.Menu_Profile = Saved
            Clas_Main.Usuario.Rule_Include = False
            Clas_Main.Usuario.Rule_Replace = False
        End Try
    End Sub

    ''' <summary>Notable points 9801 (low voltage segment and transformer), 9802 (nothing), 9803 (transformer only), 9804 (medium voltage segment only); meters 9811 (2 phases) and 9812 (3 phases).</summary>
    Private Shared Sub Make_Structures()
        ' Only the fixed ids are deleted and reinserted, so several tests can call this helper and
        ' each gets the same rows. Transformer 9803's secondary connection is type 93 ("AB", 2
        ' phases), while its own phase count is 1.
        Db.Exec("DELETE FROM `falcon`.`tipo_fase_conexao` WHERE `id` IN (91, 92, 93)")
        Db.Exec("INSERT INTO `falcon`.`tipo_fase_conexao` (`id`, `sigla`, `qt_fases`, `neutro`) VALUES (91, 'ABC', 3, 0), (92, 'AN', 1, 1), (93, 'AB', 2, 0)")
        Db.Exec("DELETE FROM `falcon`.`un_transformador` WHERE `id` IN (9801, 9803)")
        Db.Exec("INSERT INTO `falcon`.`un_transformador` (`id`, `id_ponto_notavel`, `qt_fases`, `id_tipo_fase_conexao_secundaria`) VALUES (9801, 9801, 3, 91), (9803, 9803, 1, 93)")
        Db.Exec("DELETE FROM `falcon`.`segmento_baixa_tensao` WHERE `id` = 9801")
        Db.Exec("INSERT INTO `falcon`.`segmento_baixa_tensao` (`id`, `id_ponto_notavel_1`, `id_ponto_notavel_2`, `qt_fases`) VALUES (9801, 9900, 9801, 3)")
        Db.Exec("DELETE FROM `falcon`.`segmento_media_tensao` WHERE `id` = 9804")
        Db.Exec("INSERT INTO `falcon`.`segmento_media_tensao` (`id`, `id_ponto_notavel_1`, `id_ponto_notavel_2`, `qt_fases`) VALUES (9804, 9804, 9900, 3)")
        Db.Exec("DELETE FROM `falcon`.`eq_medidor` WHERE `id` IN (9811, 9812)")
        Db.Exec("INSERT INTO `falcon`.`eq_medidor` (`id`, `id_tipo_fase_conexao`) VALUES (9811, 93), (9812, 91)")
    End Sub

    <Fact>
    Public Sub Structure_Message_Names_The_Structure_The_Point_Lacks()
        Make_Structures()
        Dim Low As String = Mod_Business_Rules.Message_Rule_Not_Exists_Structure_Low_Voltage
        Dim Medium As String = Mod_Business_Rules.Message_Rule_Not_Exists_Structure_Medium_Voltage
        ' With 3 as the last argument, point 9801 (low voltage segment) and point 9803
        ' (transformer only) both count as served. Point 9802, which has neither, gets the low
        ' voltage message.
        Assert.Equal("", Mod_Business_Rules.Get_Msg_Valid_Structure_Notable_Point_Connection(9801, 3))
        Assert.Equal("", Mod_Business_Rules.Get_Msg_Valid_Structure_Notable_Point_Connection(9803, 3))
        Assert.Equal(Low, Mod_Business_Rules.Get_Msg_Valid_Structure_Notable_Point_Connection(9802, 3))
        ' With 2, the bare point 9802 gets the medium voltage message instead, and point 9804 with
        ' its medium voltage segment gets none. With 1, even the bare point yields no message.
        Assert.Equal(Medium, Mod_Business_Rules.Get_Msg_Valid_Structure_Notable_Point_Connection(9802, 2))
        Assert.Contains("média tensão", Medium)
        Assert.Equal("", Mod_Business_Rules.Get_Msg_Valid_Structure_Notable_Point_Connection(9804, 2))
        Assert.Equal("", Mod_Business_Rules.Get_Msg_Valid_Structure_Notable_Point_Connection(9802, 1))
    End Sub

    ' The meter's phases against the structures at the point
    <Fact>
    Public Sub Meter_Phases_Are_Served_By_Transformer_Segment_Or_Secondary_Connection()
        Make_Structures()
        ' Meter 9811 (AB, 2 phases) fits point 9803 although that transformer has 1 phase, because
        ' its secondary connection AB has 2. Meter 9812 (ABC, 3 phases) does not fit there.
        Assert.True(Mod_Business_Rules.IsValid_Meterage_Phase_Connection_Notable_Point(9811, 9801, 3))
        Assert.True(Mod_Business_Rules.IsValid_Meterage_Phase_Connection_Notable_Point(9811, 9803, 3))
        Assert.False(Mod_Business_Rules.IsValid_Meterage_Phase_Connection_Notable_Point(9812, 9803, 3))
        ' Through the 3-phase medium voltage segment at 9804, the 3-phase meter is accepted. At
        ' the bare point 9802 it is rejected.
        Assert.True(Mod_Business_Rules.IsValid_Meterage_Phase_Connection_Notable_Point(9812, 9804, 2))
        Assert.False(Mod_Business_Rules.IsValid_Meterage_Phase_Connection_Notable_Point(9812, 9802, 2))
        ' The second argument narrows which segments count. With no extra criterion, the 3-phase
        ' segment at 9801 makes the check false. Requiring `qt_fases` >= 4 excludes that segment,
        ' so the point then counts as having no low voltage segment.
        Assert.False(Mod_Business_Rules.IsValid_Notable_Point_Not_Segment_Low_Voltage(9801, ""))
        Assert.True(Mod_Business_Rules.IsValid_Notable_Point_Not_Segment_Low_Voltage(9801, "`qt_fases` >= 4"))
    End Sub

    <Fact>
    Public Sub Codes_And_Criteria_For_Plotting_Movements_Patrimony_And_Orders()
        Assert.Equal("`id_situacao_ponto_notavel` = 5", Mod_Business_Rules.Get_Criterion_Notable_Point_Situation_Dmv(Mod_Business_Rules.Id_Type_Pnt_Moviment_Project))
        Assert.Equal("`id_situacao_ponto_notavel` = 4", Mod_Business_Rules.Get_Criterion_Notable_Point_Situation_Dmv(Mod_Business_Rules.Id_Type_Pnt_Moviment_Emergency))
        Assert.Equal(4L, Mod_Business_Rules.Get_Id_Situation_Notable_Point_Dmv(1))
        Assert.Equal("(`id_situacao_ponto_notavel` = 1 OR `id_situacao_ponto_notavel` = 4)", Mod_Business_Rules.Get_Criterion_Plot_Notabble_Point_Situation_Installed_Construction())
        Assert.Equal(2L, Mod_Business_Rules.Get_Id_Position_Eq_Disconnector_Dmv(3))
        Assert.Equal(1L, Mod_Business_Rules.Get_Id_Position_Eq_Disconnector_Dmv(2))
        ' The start keeps only its date, so 10:30 becomes 00:00:00. The end is widened to 23:59:59
        ' of its day, so the whole of 2 to 5 March is covered.
        Assert.Equal("`dt_movimento` BETWEEN '2024-03-02 00:00:00' AND '2024-03-05 23:59:59'", Mod_Business_Rules.Get_Criterion_Period_Dmv(#3/2/2024 10:30:00 AM#, #3/5/2024#))
        ' Movement type 1 maps to patrimony type 2 and type 3 maps to 3. Type 9, like any value
        ' these cases don't name, is expected to give 1.
        Assert.Equal(2.0, Mod_Business_Rules.Get_Criterion_Id_Type_Patrimony_In_Type_Pnt_Moviment(1))
        Assert.Equal(3.0, Mod_Business_Rules.Get_Criterion_Id_Type_Patrimony_In_Type_Pnt_Moviment(3))
        Assert.Equal(1.0, Mod_Business_Rules.Get_Criterion_Id_Type_Patrimony_In_Type_Pnt_Moviment(9))
        Assert.Equal("`os_uc_nova_ligacao` = 0 AND `os_status` = 'Incluída' AND `os_status_sub` IS NULL", Mod_Business_Rules.Get_Criterion_Default_OrderService_Commercial_Open("os"))
        ' The surrounding spaces in " Concluída " must not stop the status from being recognised.
        Assert.True(Mod_Business_Rules.IsValid_Service_Ordem_Status_LinkCenter(" Concluída ", "Aprovada"))
        ' The list may be split by line breaks or commas. The empty entry between the two commas
        ' is dropped, and the quote in C'3 is doubled so the SQL literal stays intact.
        Assert.Equal("`pri`.`zlc` IN('A1','B2','C''3')", Clas_Objetos.CO_Criterion_Clients_Pending_Zlcs("A1" & vbNewLine & "B2,,C'3"))
        ' The blank middle argument contributes no condition, so only zona and conta appear.
        Assert.Equal("`zona` = '1' AND `conta` = '7'", Clas_Objetos.CO_Criterion_Clients_Pending_ZLC("1", " ", "7"))
    End Sub

    ' Criteria run against the tables they filter
    <Fact>
    Public Sub Disconnector_And_Regulator_Unit_Type_Searches_Are_Limited_To_Their_Groups()
        ' These group ids are shared state read by the search criteria. The button's name picks
        ' which sub-table criterion is built.
        Clas_Objetos.Criterion_Group_Unity.Id_tipo_unidade_grupo_seccionador = 5
        Clas_Objetos.Criterion_Group_Unity.Id_tipo_unidade_grupo_regulador = 6
        Using Owner As New Form
            Assert.Equal("`id_tipo_unidade_grupo` = 5", Mod_Business_Rules.Get_Criterion_Un_Seccionador_Search_Sub_Tables(Owner, New Button With {.Name = "Btn_Localiza_Tipo_Unidade"}))
            Assert.Equal("`id_tipo_unidade_grupo` = 6", Mod_Business_Rules.Get_Criterion_Un_Regulador_Search_Sub_Tables(Owner, New Button With {.Name = "Btn_Localiza_Tipo_Unidade"}))
        End Using
    End Sub

    <Fact>
    Public Sub Disconnector_Movement_Criteria_And_Phase_Filter_Select_The_Right_Rows()
        Db.Exec("DELETE FROM `falcon`.`eq_seccionador` WHERE `id` IN (9901, 9902, 9903)")
        Db.Exec("INSERT INTO `falcon`.`eq_seccionador` (`id`, `id_situacao_eq_seccionador`, `id_posicao_eq_seccionador`) VALUES (9901, 2, 3), (9902, 1, 2), (9903, 1, 1)")
        ' GROUP_CONCAT joins every matching id with commas, so CLng succeeds only when exactly one
        ' id matches. Each assert therefore also proves that the criterion picked a single row.
        Dim Ids = Function(Criterion As String) CLng(Db.Scalar("SELECT GROUP_CONCAT(`id`) FROM `falcon`.`eq_seccionador` WHERE `id` IN (9901, 9902, 9903) AND " & Criterion))
        ' The installed criterion picks situation 2, position 3 (row 9901). The in-progress
        ' criterion picks situation 1 with position 2 for a project (row 9902) and position 1 for
        ' a construction (row 9903).
        Assert.Equal(9901L, Ids(Mod_Business_Rules.Get_Criterion_Eq_Disconnector_Situation_Position_Installed_Dmv()))
        Assert.Equal(9902L, Ids(Mod_Business_Rules.Get_Criterion_Eq_Disconnector_Situation_Position_In_Curse_Dmv(Mod_Business_Rules.Id_Type_Pnt_Moviment_Project)))
        Assert.Equal(9903L, Ids(Mod_Business_Rules.Get_Criterion_Eq_Disconnector_Situation_Position_In_Curse_Dmv(Mod_Business_Rules.Id_Type_Pnt_Moviment_Construction)))

        Make_Structures()
        Dim Form As New Form
        Dim Phase As New TextBox With {.Name = "Txt_Id_Tipo_Fase_Conexao"}
        Form.Controls.Add(Phase)
        ' With the flag False no criterion is built. With True, rows with a neutral are excluded,
        ' so of 91, 92 and 93 only 92 (AN, neutro 1) drops out and 2 remain.
        Assert.Equal("", Mod_Business_Rules.Get_Criterion_Segmento_Media_Tensao_Search_Sub_Tables(Form, Phase, False))
        Dim Not_Neutral As String = Mod_Business_Rules.Get_Criterion_Segmento_Media_Tensao_Search_Sub_Tables(Form, Phase, True)
        Assert.Equal(2L, Mod_Hand.Count_Registry_Table("tipo_fase_conexao", Not_Neutral & " AND `id` IN (91, 92, 93)", "falcon"))
    End Sub

    <Fact>
    Public Sub Current_Flow_Numbers_The_Units_And_Segments_Of_A_Feeder()
        ' The flow tables are emptied completely, because sequence numbers left by an earlier run
        ' would change the numbers asserted below.
        For Each T As String In {"flx_uns", "flx_uns_det", "flx_uns_all", "flx_smt_det"}
            Db.Exec("DELETE FROM `falcon`.`" & T & "`")
        Next
        Db.Exec("DELETE FROM `falcon`.`un_seccionador` WHERE `id` IN (9601, 9602, 9603)")
        ' Feeder 1 of substation 8 has units 9601 (points 100→101) and 9602 (101→102). Feeder 9631
        ' of substation 31 has only unit 9603.
        Db.Exec("INSERT INTO `falcon`.`un_seccionador` (`id`, `id_subestacao`, `id_alimentador`, `id_ponto_notavel_1`, `posicao_1`, `id_ponto_notavel_2`, `posicao_2`) VALUES (9601, 8, 1, 100, 1, 101, 2), (9602, 8, 1, 101, 1, 102, 2), (9603, 31, 9631, 103, 1, 104, 2)")
        Db.Exec("DELETE FROM `falcon`.`alimentador` WHERE `id` IN (1, 9631)")
        Db.Exec("INSERT INTO `falcon`.`alimentador` (`id`, `id_subestacao`, `id_un_seccionador`, `id_ponto_notavel`) VALUES (1, 8, 9602, 101), (9631, 31, 9603, 103)")
        ' Segments 9701 and 9702 end at point 100, the first point of parent unit 9601. Segment
        ' 9703 starts there instead.
        Db.Exec("INSERT INTO `falcon`.`flx_smt_det` (`id_subestacao`, `id_alimentador`, `id_parent`, `id_segmento_media_tensao`, `id_ponto_notavel_1`, `id_ponto_notavel_2`) VALUES (8, 1, 9601, 9701, 200, 100), (8, 1, 9601, 9702, 201, 100), (8, 1, 9601, 9703, 100, 202)")
        Dim Sequence = Function(Table As String, Key As String, Id As Integer) Db.Scalar("SELECT `sequencia` FROM `falcon`.`" & Table & "` WHERE `" & Key & "` = " & Id)

        ' Copying a feeder's units leaves them unnumbered. The count of 2 checks that both units
        ' of feeder 1 arrived with a null sequence.
        Mod_Current_Flow.Set_All_Unity_Disconnector(8, 1)
        Mod_Current_Flow.Set_All_Unity_Disconnector(31, 9631)
        Assert.Equal(2L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`flx_uns` WHERE `id_ponto_notavel_1` IN (100, 101) AND `sequencia` IS NULL")))
        ' Numbering a single feeder gives its entry unit 9602 the number 1. The full walk that
        ' follows renumbers it as 2 and numbers 9601 as 1.
        Mod_Current_Flow.Cur_Flw_Uns(8, 1, 0)
        Assert.Equal(1, CInt(Sequence("flx_uns", "id_un_seccionador", 9602)))
        Mod_Current_Flow.Cur_Flw()
        Assert.Equal(2, CInt(Sequence("flx_uns", "id_un_seccionador", 9602)))
        Assert.Equal(1, CInt(Sequence("flx_uns", "id_un_seccionador", 9601)))
        ' Every feeder is walked: the one of substation 31 gets its unit numbered too.
        Assert.Equal(1, CInt(Sequence("flx_uns", "id_un_seccionador", 9603)))

        ' Only the segments that end at point 100 are numbered, 9701 as 1 and 9702 as 2. Segment
        ' 9703, which leaves that point, keeps a null sequence.
        Mod_Current_Flow.Cur_Flw_Uns_Smt()
        Assert.Equal(1, CInt(Sequence("flx_smt_det", "id_segmento_media_tensao", 9701)))
        Assert.Equal(2, CInt(Sequence("flx_smt_det", "id_segmento_media_tensao", 9702)))
        Assert.True(IsDBNull(Sequence("flx_smt_det", "id_segmento_media_tensao", 9703)))

        ' This records 9602 as fed from 9601 with sequence 1. The two criteria together then
        ' select 9602 and nothing else from un_seccionador.
        Mod_Current_Flow.Add_Flx_Uns_Det(9601, 9602, 1)
        Mod_Current_Flow.Add_Flx_Uns_All(9601, 9602)
        Assert.Equal(1, CInt(Sequence("flx_uns_det", "id_un_seccionador", 9602)))
        Dim Fed As String = Mod_Business_Rules.Get_Criterion_Flx_Uns_All(9601, False) & " AND " & Mod_Business_Rules.Get_Criterion_Flx_Uns_All_Not_Father(9601, False)
        Assert.Equal(9602L, CLng(Db.Scalar("SELECT GROUP_CONCAT(`pri`.`id`) FROM `falcon`.`un_seccionador` `pri` WHERE " & Fed)))
    End Sub

    ' The trial walk from its fixed entry point
    <Fact>
    Public Sub Arrow_Trial_Numbers_Segments_Outward_From_The_Entry_Point()
        ' Segment 1 has point 13005 and starts with the values 9 and 9, which the walk replaces.
        ' Segment 4 belongs to unit 6 and has points 50 and 51, which no other segment shares.
        Db.Exec("DELETE FROM `falcon`.`teste_flecha`")
        Db.Exec("INSERT INTO `falcon`.`teste_flecha` (`id_segmento_media_tensao`, `id_un_seccionador`, `id_ponto_notavel_1`, `id_ponto_notavel_2`, `sequencia`, `sequencia_det`) VALUES (1, 5, 13005, 2, 9, 9), (2, 5, 2, 3, NULL, NULL), (3, 5, 3, 4, NULL, NULL), (4, 6, 50, 51, NULL, NULL), (5, 5, 3, 6, NULL, NULL)")
        ' The walk runs through the test's Ui helper. The empty message list shows the walk raised
        ' no dialog.
        Ui.Run_Answering(AddressOf Mod_Current_Flow.Teste_Flecha_1)
        Assert.Empty(Ui.Messages)
        ' Each segment is written as "id:sequencia.sequencia_det", with '-' standing for null, so
        ' a single string compares every row at once. Segment 2 (1.2) shares point 2 with segment
        ' 1, segment 3 (2.1) reaches point 3, and the unconnected segment 4 stays "-.-".
        Dim Numbers As String = CStr(Db.Scalar("SELECT GROUP_CONCAT(CONCAT(`id_segmento_media_tensao`, ':', IFNULL(`sequencia`, '-'), '.', IFNULL(`sequencia_det`, '-')) ORDER BY `id_segmento_media_tensao`) FROM `falcon`.`teste_flecha`"))
        ' Segment 5 is numbered once, from segment 3 that reaches it first, not again by the walk from segment 2.
        Assert.Equal("1:1.1,2:1.2,3:2.1,4:-.-,5:3.1", Numbers)
    End Sub

    <Fact>
    Public Sub Small_Calculations_Give_kVA_And_Sum_Invoice_Items()
        ' A value of 100 is expected to give 1.85, and 0 gives 0.
        Assert.Equal(1.85, Mod_Principal.Calculate_kWh_To_kVA(100))
        Assert.Equal(0.0, Mod_Principal.Calculate_kWh_To_kVA(0))
        Dim Saved As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' The host runs in the Brazilian culture, whose decimal separator is a comma.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
            ' Items are separated by ";" and split into a name and a value at "?". Every item
            ' whose name begins with the key is summed: ab1 (2.5) plus ab2 (1) gives 3.5, and the
            ' "$x" after 1 is not part of the value. The expected 2.5 under pt-BR shows that the
            ' "." in the text is read as a decimal point whatever the culture's separator. The 6
            ' is the number of decimal places compared.
            Assert.Equal(3.5, Mod_Principal.Fat_BuscaValorItem("ab1?2.5;cd?7;ab2?1$x;", "ab"), 6)
            Assert.Equal(7.0, Mod_Principal.Fat_BuscaValorItem("ab1?2.5;cd?7;ab2?1$x;", "cd"), 6)
            ' A key that matches no item name gives 0.
            Assert.Equal(0.0, Mod_Principal.Fat_BuscaValorItem("ab1?2.5;", "zz"))
        Finally
            ' The culture is per thread, so it is restored here for the tests that run after this
            ' one.
            Threading.Thread.CurrentThread.CurrentCulture = Saved
        End Try
    End Sub

End Class
