''' <summary>
''' Warehouse: reports and requisitions of the warehouse schema shown on a form and in grids,
''' conductor checks against them, and the text of a conductor's removal.
''' </summary>
Public Class WarehouseTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor reseeds every warehouse
    ''' fixture before each one runs.
    ''' </summary>
    Public Sub New()
        Db.Open()
        Clas_Main.Integracao.BD_Almox = "almox"
        Clas_Main.Integracao.BD_LinkCenter = "linkcenter"
        ' Report 7301 belongs to OS 555. It has no data_apontamento, and its description and
        ' observation are shown together on the form.
        Db.Exec("REPLACE INTO `almox`.`laudo` (`id`, `data`, `data_apontamento`, `id_os`, `id_ordem_vida`, `ordem`, `subordem`, `tipo`, `descricao`, `observacao`) VALUES (7301, '2024-03-05 10:00:00', NULL, 555, 91, 'O-9', 'S-9', 'ODD', 'Laudo da OS', 'ok')")
        Db.Exec("DELETE FROM `almox`.`laudo_det` WHERE `id` = 7301")
        ' There are two origin lines: 501 with 100 MT and 502 with 20 KG. The grid test converts
        ' these through the factors of segment 7301.
        Db.Exec("INSERT INTO `almox`.`laudo_det` (`id`, `id_material_origem`, `descr_material_origem`, `unidade_origem`, `quantidade_origem`, `almox_origem`, `destino`, `unidade_destino`, `quantidade_destino`, `almox_destino`) VALUES " &
                "(7301, 501, 'Cabo fase', 'MT', 100, 'A1', 'Desativação', 'MT', 0, 'MS'), (7301, 502, 'Cabo neutro', 'KG', 20, 'A1', 'Sucata', 'KG', 0, 'MS')")
        ' Requisitions 7302 and 7303 share protocol 9/1, but 7303 is cancelled with no order, and
        ' the protocol lookup is expected to return only 7302.
        Db.Exec("REPLACE INTO `almox`.`saida` (`id`, `data_requisicao`, `data_saida`, `data_cancelamento`, `id_ordem`, `ordem`, `subordem`, `tipo_ordem`, `descricao`, `beneficiado`, `sequencia_os`, `protocolo`, `sub_protocolo`) VALUES " &
                "(7302, '2024-03-04 09:30:00', '2024-03-05 00:00:00', NULL, 7302, 'O-7', 'S-7', 'ODI', 'Saída da OS', 'Maria', 556, 9, 1), (7303, '2024-03-04', NULL, '2024-03-06', NULL, 'O-X', '', '', 'Cancelada', '', 556, 9, 1)")
        ' Order 7302 maps to vida 4242, which is the number the form shows for the requisition's
        ' order.
        Db.Exec("REPLACE INTO `almox`.`ordem` (`id`, `id_vida`) VALUES (7302, 4242)")
        Db.Exec("DELETE FROM `almox`.`saida_det` WHERE `id_saida` = 7302")
        ' Material 601 has 120 requested but 90 issued; 602 has 100 issued. The totals below use
        ' the issued quantity.
        Db.Exec("INSERT INTO `almox`.`saida_det` (`id_saida`, `id_material`, `descricao`, `unidade`, `quantidade_requisitada`, `quantidade_saida`, `quantidade_devolvida`) VALUES (7302, 601, 'Cabo fase', 'MT', 120, 90, 0), (7302, 602, 'Cabo neutro', 'MT', 100, 100, 0)")
        ' The factors are 0.5 and 0.25 for 501/502 and 0.2 and 0.1 for 601/602. For example, 501
        ' gives 100 × 0.5 = 50 kg, and 502 gives 20 kg / 0.25 = 80 of length.
        Db.Exec("REPLACE INTO `falcon`.`segmento_condutor` (`id`, `id_material_almox_fase`, `id_material_almox_neutro`, `vl_fator_conversao_fase`, `vl_fator_conversao_neutro`) VALUES (7301, 501, 502, 0.5, 0.25), (7302, 601, 602, 0.2, 0.1)")
    End Sub

    ''' <summary>
    ''' Unlike Ui.Grid, this grid has no rows and keeps its new-entry row, which is why the asserts
    ''' skip rows where IsNewRow is true.
    ''' </summary>
    Private Shared Function New_Grid(ParamArray Columns() As String) As DataGridView
        Dim Grid As New DataGridView
        For Each Name As String In Columns
            Grid.Columns.Add(Name, Name)
        Next
        Return Grid
    End Function

    ' ---- report and requisition into a form and a grid ----

    <Fact>
    Public Sub Report_And_Requisition_Fill_The_Form_With_Dates_As_Day_Month_Year()
        ' The asserts read the boxes by position: the first six for the report and the rest for
        ' the requisition, so the order of names matters.
        Using Frm As Form = Form_With("Txt_Id_Laudo_Almox", "Txt_Ds_Laudo_Almox", "Txt_Data_Laudo_Almox", "Txt_Data_Apontamento_Laudo_Almox", "Txt_Ordem_Laudo_Almox", "Txt_Id_Ordem_Laudo_Almox",
                                                     "Txt_Id_Saida_Almox", "Txt_Ds_Saida_Almox", "Txt_Data_Requisicao_Almox", "Txt_Data_Saida_Almox", "Txt_Id_Ordem_Saida_Almox")
            ' With id 0, the report is found through OS 555.
            Assert.True(Mod_Query.Set_Dmv_Laudo_Almoxarifado(Frm, 0, 555))
            ' Dates are shown as day/month/year, the null data_apontamento gives an empty box, and
            ' the description and observation are joined by a space.
            Assert.Equal("7301|Laudo da OS ok|05/03/2024||O-9|91", String.Join("|", Frm.Controls.Cast(Of Control).Take(6).Select(Function(C) C.Text)))
            ' Each call that passes a record id and True as its last argument is expected to
            ' return False, whether or not an order number is also given.
            Assert.False(Mod_Query.Set_Dmv_Laudo_Almoxarifado(Frm, 7301, 555, True))
            ' With protocol 9 and sub-protocol 1, the lookup returns 7302 and not the cancelled
            ' 7303.
            Assert.True(Mod_Query.Set_Dmv_Requisicao_Almoxarifado(Frm, 0, 0, 9, 1))
            ' The description is the beneficiary, then " - ", then the text. The last box shows
            ' vida 4242 taken from almox.ordem.
            Assert.Equal("7302|Maria - Saída da OS|04/03/2024|05/03/2024|4242", String.Join("|", Frm.Controls.Cast(Of Control).Skip(6).Select(Function(C) C.Text)))
            Assert.False(Mod_Query.Set_Dmv_Requisicao_Almoxarifado(Frm, 7302, 556, 0, 0, True))
            Assert.False(Mod_Query.Set_Dmv_Laudo_Almoxarifado(Frm, 7301, 0, True))
            Assert.False(Mod_Query.Set_Dmv_Requisicao_Almoxarifado(Frm, 7302, 0, 0, 0, True))
        End Using
    End Sub

    <Fact>
    Public Sub Report_And_Requisition_Lines_Fill_The_Grids_With_Conductor_Totals()
        Dim Report As DataGridView = New_Grid("id", "id_parent", "id_prj", "sg_prj", "ds_prj", "id_laudo_almox", "ds_laudo_almox", "id_material_origem", "descr_material_origem", "unidade_origem",
                                              "quantidade_origem", "almox_origem", "destino", "unidade_destino", "quantidade_destino", "almox_destino", "vl_fator_conversao", "vl_total_comprimento", "vl_total_kg")
        ' The material list mixes a quoted code, a plain one and a non-number. Both materials
        ' still load and no dialog opens.
        Ui.Run_Answering(Sub() Mod_Query.Set_Dmv_Laudo_Det_Almoxarifado_Dwg(Report, 7301, "Laudo", "'501', 502, x", True, 8, "P", "Prj"))
        Assert.Empty(Ui.Messages)
        ' Worked numbers: 501 has 100 of length, so 100 × 0.5 = 50 kg; 502 has 20 kg, so 20 / 0.25
        ' = 80 of length.
        Assert.Equal("501 100 50 0.5,502 80 20 0.25", String.Join(",", Report.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(
            Function(R) String.Join(" ", {"id_material_origem", "vl_total_comprimento", "vl_total_kg", "vl_fator_conversao"}.Select(Function(C) Convert.ToString(R.Cells(C).Value, Globalization.CultureInfo.InvariantCulture))))))
        Dim Requisition As DataGridView = New_Grid("id", "id_parent", "id_prj", "sg_prj", "ds_prj", "id_saida_almox", "ds_saida_almox", "id_material", "descricao", "unidade",
                                                   "quantidade_requisitada", "quantidade_saida", "quantidade_devolvida", "vl_fator_conversao", "vl_total_comprimento", "vl_total_kg")
        ' Only 601 is listed, so only one line appears: 90 issued × 0.2 = 18 kg.
        Ui.Run_Answering(Sub() Mod_Query.Set_Dmv_Saida_Det_Almoxarifado_Dwg(Requisition, 7302, "Saída", "601"))
        Assert.Equal("601 90 18", String.Join(",", Requisition.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(
            Function(R) String.Join(" ", {"id_material", "vl_total_comprimento", "vl_total_kg"}.Select(Function(C) Convert.ToString(R.Cells(C).Value, Globalization.CultureInfo.InvariantCulture))))))
        ' No material listed: both grids say the document has none of the materials.
        Ui.Run_Answering(Sub() Mod_Query.Set_Dmv_Saida_Det_Almoxarifado_Dwg(Requisition, 7302, "Saída", ""))
        ' An empty material list produces the "does not exist" message for the requisition.
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Inválido: A requisição não existe"))
        Ui.Run_Answering(Sub() Mod_Query.Set_Dmv_Laudo_Det_Almoxarifado_Dwg(Report, 7301, "Laudo", ""))
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Inválido: O laudo não existe"))
    End Sub

    ' ---- conductor checks and the removal text ----

    <Fact>
    Public Sub Requisition_Check_Reports_A_Missing_Code_Without_Comparing_Its_Quantity()
        ' The comment cache is loaded first. Each message below names the segment as "segmento de
        ' baixa tensão", both for the table and for its _dmv variant.
        Mod_Structure_Table.Init_Thread_Table_Comment()
        ' The requisition checks write their messages into the shared report message.
        Mod_Warehouse_Report.Message_Report = ""
        ' Code 601 is present, so its quantity is compared with the length of 100 and reported.
        ' Neutral 602, with 100 issued, adds no message.
        Mod_Warehouse_Requisition.Valid_Warehouse_Conductor_Requisition("segmento_baixa_tensao_dmv", 1, 7302, 601, 602, 100)
        Assert.Equal(" - A Quantidade do material informado na requisição para fio fase do segmento de baixa tensão está diferente do comprimento.", Mod_Warehouse_Report.Message_Report)
        Mod_Warehouse_Report.Message_Report = ""
        ' Phase 699 is not in the requisition, so only the missing-code message appears and no
        ' quantity is compared.
        Mod_Warehouse_Requisition.Valid_Warehouse_Conductor_Requisition("segmento_baixa_tensao", 1, 7302, 699, 602, 100)
        Assert.Equal(" - O Código do material para fio fase do segmento de baixa tensão não existe na requisição.", Mod_Warehouse_Report.Message_Report)
        Mod_Warehouse_Report.Message_Report = ""
        Dim Grid As DataGridView = New_Grid("id_material", "quantidade_saida")
        Grid.Rows.Add(601, 100)
        ' This overload checks against a grid instead of a requisition id. Phase 601 is found
        ' there, and neutral 699 is reported as missing.
        Mod_Warehouse_Requisition.Valid_Warehouse_Conductor_Requisition("segmento_baixa_tensao", 1, 601, 699, 100, Grid)
        Assert.Equal(" - O Código do material para fio neutro do segmento de baixa tensão não existe na requisição.", Mod_Warehouse_Report.Message_Report)
        Mod_Warehouse_Report.Message_Report = ""
        ' Requisition 0 stops the check after one message, without looking up any material.
        Mod_Warehouse_Requisition.Valid_Warehouse_Conductor_Requisition("segmento_baixa_tensao", 1, 0, 601, 602, 100)
        Assert.Equal(" - Não foi informado a requisição do almoxarifado.", Mod_Warehouse_Report.Message_Report)
        Mod_Warehouse_Report.Message_Report = ""
        ' The neutral is 0 and is skipped; phase 501, with 100 in the report, differs from the
        ' length of 90.
        Mod_Warehouse_Report.Valid_Warehouse_Conductor_Report("segmento_baixa_tensao", 1, 7301, 501, 0, 90)
        Assert.Equal(" - A Quantidade do material informado no laudo para fio fase do segmento de baixa tensão está diferente do comprimento.", Mod_Warehouse_Report.Message_Report)
        Mod_Warehouse_Report.Message_Report = ""
        Mod_Warehouse_Report.Valid_Warehouse_Conductor_Report("segmento_baixa_tensao", 1, 7301, 501, 699, 90)
        ' When both fail, the messages are joined by "; ", with the neutral's missing code placed
        ' before the phase's quantity.
        Assert.Equal(" - O Código do material para fio neutro do segmento de baixa tensão não existe no laudo.; - A Quantidade do material informado no laudo para fio fase do segmento de baixa tensão está diferente do comprimento.", Mod_Warehouse_Report.Message_Report)
        ' Both materials of report 7301 have a destination, and the check passes.
        Assert.True(Mod_Warehouse_Report.IsValid_Disable_Material_Report(7301, 501, 502))
        ' A phase-only conductor (neutral 0) against a grid that keeps its new-entry row.
        Dim Report As DataGridView = New_Grid("id_material_origem", "destino", "almox_destino")
        Report.Rows.Add(502, "Sucata", "MS")
        ' This grid holds only 502 with neutral 0, plus its new-entry row, and the check fails.
        Assert.False(Mod_Warehouse_Report.IsValid_Disable_Material_Report(502, 0, Report))
    End Sub

    <Fact>
    Public Sub Removal_Text_Tells_The_Conductor_Its_Materials_And_The_Movement()
        Mod_Structure_Table.Init_Thread_Table_Comment()
        Mod_Structure_Table.Init_Thread_Table_Structure()
        ' These rows supply every part of the text: the segment's data, its movement, the reason,
        ' and the service order's class.
        Db.Exec("REPLACE INTO `falcon`.`segmento_baixa_tensao` (`id`, `sigla`, `descricao`, `dt_instalacao`, `ds_regiao`, `id_material_almox_fase`, `ds_material_almox_fase`, `id_material_almox_neutro`, `ds_material_almox_neutro`) VALUES (7401, 'BT-1', 'Rua A', '2020-01-02', 'Norte', 601, 'Cabo fase', 602, 'Cabo neutro')")
        Db.Exec("REPLACE INTO `falcon`.`segmento_baixa_tensao_dmv` (`id`, `dt_movimento`, `id_seq_fatd`, `id_os_fatd`, `id_sub_os_fatd`, `ds_pat`, `modelo`, `ordem`, `sub_ordem`) VALUES (7401, '2024-03-07', 8701, 870, 2, 'PAT março', 'ODD', 'O-1', 'S-1')")
        Db.Exec("REPLACE INTO `falcon`.`tipo_motivo_movimento` (`id`, `descricao`) VALUES (3, 'Furto')")
        Db.Exec("REPLACE INTO `linkcenter`.`os` (`sequencia_os`, `id_class_comercial`, `descr_class_comercial`) VALUES (8701, 'A1', 'Ligação nova')")
        ' The expected text shows dates as day/month/year and writes the region and reason in
        ' lower case. It gives the protocol as "os - sub" and takes the requested service from
        ' linkcenter.os.
        Dim Text As String = Mod_Warehouse_Report.Get_Text_Conductor_Technical_Report("segmento_baixa_tensao", 7401, 3, False, 7401)
        Assert.Equal("O segmento de baixa tensão com registro 7401 / BT-1 - Rua A, sendo a última movimentação de instalação em 02/01/2020 no perímetro norte, vinculado ao código do almoxarifado da fase 601 - Cabo fase e o neutro 602 - Cabo neutro, foi retirado em 07/03/2024 pelo motivo ( furto ). Realizado pela ordem de serviço de número 8701, com protocolo ( 870 - 2), serviço solicitado A1 - Ligação nova. Registrado no patrimônio de referênccia (PAT março) com tipo ( ODD ) na ordem O-1 e sub-ordem S-1.", Text)
        ' Reason 0 yields an empty text.
        Assert.Equal("", Mod_Warehouse_Report.Get_Text_Conductor_Technical_Report("segmento_baixa_tensao", 7401, 0, False))
    End Sub

End Class
