''' <summary>Quick filters and totals of the sub-table grids.</summary>
Public Class GridFilterTests

    Private ReadOnly Grid As New DataGridView With {.Name = "Dwg_Grid_Trecho"}

    Public Sub New()
        GridData.Prepare()
        ' The owner PD is recreated as active and default. Rows 1 and 2 of grid_trecho carry owner
        ' PD.
        Db.Exec("DELETE FROM `falcon`.`proprietario` WHERE `sigla` = 'PD'")
        Db.Exec("INSERT INTO `falcon`.`proprietario` (`sigla`, `descricao`, `ativo`, `padrao`) VALUES ('PD', 'Distribuidora', 1, 1)")
        GridData.Form_With_Controls(Grid)
        ' All four rows are loaded with an empty search and no totalling method, so each filter
        ' test starts from the full table.
        Mod_DataGrid.Load_Sub_Tables_DataGridView("grid_trecho", {Grid}, "", "", False)
    End Sub

    ''' <summary>
    ''' The six buttons always come in this order: 0 Urbano, 1 Rural, 2 Distribuidora, 3 Outros, 4
    ''' Grupo_Media_Tensao, 5 Grupo_Baixa_Tensao. The names given in Checked start ticked.
    ''' </summary>
    Private Shared Function Buttons(ByVal Prefix As String, ByVal ParamArray Checked() As String) As ToolStripButton()
        Return {"Urbano", "Rural", "Distribuidora", "Outros", "Grupo_Media_Tensao", "Grupo_Baixa_Tensao"}.Select(
            Function(Name) New ToolStripButton(Name) With {.Name = Prefix & Name, .CheckOnClick = True, .Checked = Checked.Contains(Name)}).ToArray()
    End Function

    ''' <summary>
    ''' The ids are returned as text in grid row order.
    ''' </summary>
    Private Function Ids() As String()
        Return GridData.Values(Grid, "id").ToArray()
    End Function

    <Fact>
    Public Sub Tsp_Sub_Tables_Filter_Joins_Regions_Owners_And_Tensions_As_Separate_Groups()
        Dim Strip As New ToolStrip With {.Name = "Tsp_Grid_Trecho"}
        ' Regions, owners and tensions are separate groups: a row must match one checked region
        ' and one checked owner. Urbano+Rural with Distribuidora keeps ids 1 and 2, the PD rows.
        Strip.Items.AddRange(Buttons("Tsp_Grid_Trecho_Tsb_", "Urbano", "Rural", "Distribuidora"))
        Mod_DataGrid.Tsp_Sub_Tables_Filter_Tsb_Filter_Click(Strip.Items(0), {Grid}, {Strip})
        Assert.Equal({"1", "2"}, Ids())
        CType(Strip.Items(0), ToolStripButton).Checked = False
        CType(Strip.Items(1), ToolStripButton).Checked = False
        CType(Strip.Items(4), ToolStripButton).Checked = True
        ' With only Distribuidora and medium tension ticked, the only row that is both PD and MT
        ' is id 1.
        Mod_DataGrid.Tsp_Sub_Tables_Filter_Tsb_Filter_Click(Strip.Items(4), {Grid}, {Strip})
        Assert.Equal({"1"}, Ids())
    End Sub

    <Fact>
    Public Sub Ts_Sub_Tabelas_Filtro_Keeps_The_Owner_Filter_Beside_The_Tension_Filter()
        ' The legacy handler with "tsb_Qtd_" buttons gives the same result: PD and MT keep only id
        ' 1.
        Dim Botoes() As ToolStripButton = Buttons("tsb_Qtd_", "Distribuidora", "Grupo_Media_Tensao")
        Mod_DataGrid.Ts_Sub_Tabelas_Filtro_tsb_Filtro_Click(Botoes(4), Grid, Botoes)
        Assert.Equal({"1"}, Ids())
    End Sub

    <Fact>
    Public Sub Totalize_Toolstrip_Counts_Rows_In_Count_Mode_And_Sums_Kilometres_In_Length_Mode()
        Dim Count As New ToolStrip With {.Name = "Tsp_Grid_Trecho"}
        ' Each box name ends in its category. A strip name without a suffix selects count mode.
        For Each Name As String In {"Total", "Urbano", "Rural", "Distribuidora", "Outros", "Grupo_Media_Tensao", "Grupo_Baixa_Tensao"}
            Count.Items.Add(New ToolStripTextBox With {.Name = "Tsp_Grid_Trecho_Tst_Qtd_" & Name})
        Next
        Mod_DataGrid.Totalize_Sub_Tables_DataGridView_Toolstrip(Grid, {Count})
        ' Over all four rows the total is 4, and every region, owner and tension splits the rows 2
        ' and 2.
        Assert.Equal({"4", "2", "2", "2", "2", "2", "2"}, Count.Items.Cast(Of ToolStripItem)().Select(Function(T) T.Text).ToArray())
        ' The "_Km" suffix selects length mode, which sums vl_comprimento in kilometres: all rows
        ' 3500 → 3.5, urban 1500+750 → 2.25, other owners (ids 3, 4) 1000+750 → 1.75.
        Dim Length As New ToolStrip With {.Name = "Tsp_Grid_Trecho_Km"}
        For Each Name As String In {"Total", "Urbano", "Outros"}
            Length.Items.Add(New ToolStripTextBox With {.Name = "Tsp_Grid_Trecho_Tst_Km_" & Name})
        Next
        Mod_DataGrid.Totalize_Sub_Tables_DataGridView_Toolstrip(Grid, {Length})
        Assert.Equal({Format$(3.5, "#,#####0.00000"), Format$(2.25, "#,#####0.00000"), Format$(1.75, "#,#####0.00000")}, Length.Items.Cast(Of ToolStripItem)().Select(Function(T) T.Text).ToArray())
        ' A toolstrip without a total box, whose name gives the count or length mode, runs without failing.
        Dim No_Total As New ToolStrip With {.Name = "Tsp_Grid_Trecho"}
        No_Total.Items.Add(New ToolStripTextBox With {.Name = "Tsp_Grid_Trecho_Tst_Qtd_Urbano"})
        Mod_DataGrid.Totalize_Sub_Tables_DataGridView_Toolstrip(Grid, {No_Total})
    End Sub

    <Fact>
    Public Sub Totaliza_Legacy_Counts_And_Lengths_Follow_The_Filtered_Rows()
        ' Filtering on Rural alone leaves ids 2 and 3.
        Dim Botoes() As ToolStripButton = Buttons("tsb_Qtd_", "Rural")
        Mod_DataGrid.Ts_Sub_Tabelas_Filtro_tsb_Filtro_Click(Botoes(1), Grid, Botoes)
        Dim Quantidade() As ToolStripTextBox = {"Total", "Urbano", "Rural", "Distribuidora", "Outros", "Grupo_Media_Tensao", "Grupo_Baixa_Tensao"}.Select(
            Function(Name) New ToolStripTextBox With {.Name = "Tsp_Trecho_txt_Qtd_" & Name}).ToArray()
        Mod_DataGrid.Totaliza_Sub_Tabelas_DataGridView_ToolStripTextBox_Quantidade(Grid, Quantidade)
        ' Counts follow the filtered rows: total 2, Urbano 0, Rural 2, Distribuidora 1 (id 2),
        ' Outros 1 (id 3), medium tension 1 (id 3), low tension 1 (id 2).
        Assert.Equal({"2", "0", "2", "1", "1", "1", "1"}, Quantidade.Select(Function(T) T.Text).ToArray())
        ' The five boxes are filled by position. Lengths: total 250+1000 m → 1.25, urban 0, rural
        ' 1.25, distributor (id 2) 0.25, other (id 3) 1.0.
        Dim Comprimento() As ToolStripTextBox = Enumerable.Range(0, 5).Select(Function(I) New ToolStripTextBox).ToArray()
        Mod_DataGrid.Totaliza_Sub_Tabelas_DataGridView_ToolStripTextBox_Comprimento(Grid, Comprimento)
        Assert.Equal({1.25, 0, 1.25, 0.25, 1.0}.Select(Function(V) Format$(V, "#,#####0.00000")).ToArray(), Comprimento.Select(Function(T) T.Text).ToArray())
    End Sub

End Class
