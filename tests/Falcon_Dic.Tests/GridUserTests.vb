''' <summary>Per-user column order of the grids and window size of the forms.</summary>
Public Class GridUserTests

    ''' <summary>
    ''' Each test starts from empty per-user order and size tables. Both caches are reloaded right
    ''' after the deletes, so they hold nothing left by an earlier test.
    ''' </summary>
    Public Sub New()
        Db.Open()
        Db.Exec("DELETE FROM `falcon`.`cnf_user_display_index`")
        Db.Exec("DELETE FROM `falcon`.`cnf_user_frm`")
        Mod_Cnf_User_Display_Index.Init_Cnf_User_Display_Index()
        Mod_Cnf_User_Frm.Init_Cnf_User_Frm()
    End Sub

    ''' <summary>A grid with three columns inside a panel of the form Frm_Trechos, as a host form lays it out.</summary>
    Private Shared Function Grid_In_Panel() As DataGridView
        ' Columns are added in the order id, descricao, sg_regiao, so their display indexes start
        ' as 0, 1 and 2.
        Dim Grid As New DataGridView With {.Name = "Dwg_Trecho"}
        For Each Name As String In {"id", "descricao", "sg_regiao"}
            Grid.Columns.Add(Name, Name)
        Next
        ' The grid sits in a panel, not directly on the form. Stored reads under Frm_Trechos, so
        ' saves and loads must climb past Pnl_Lista to the owning form.
        Dim Panel As New Panel With {.Name = "Pnl_Lista"}
        Panel.Controls.Add(Grid)
        Dim Owner As New Form With {.Name = "Frm_Trechos"}
        Owner.Controls.Add(Panel)
        Return Grid
    End Function

    ''' <summary>The display index of each column.</summary>
    Private Shared Function Indexes(ByVal Grid As DataGridView) As Integer()
        Return Grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(C) C.DisplayIndex).ToArray()
    End Function

    ''' <summary>The display index stored for each column of the grid Dwg_Trecho of Frm_Trechos, as the reloaded cache gives them.</summary>
    Private Shared Function Stored() As Integer()
        ' Reloading first makes the check read what reached the table, not what a save left in
        ' memory.
        Mod_Cnf_User_Display_Index.Init_Cnf_User_Display_Index()
        Dim Pairs(,) As Integer = Mod_Cnf_User_Display_Index.Get_Cnf_User_Display_Index_CI_DI("Frm_Trechos", "Dwg_Trecho")
        If Pairs Is Nothing Then Return {}
        ' Each row pairs a column index with its display index. Sorting by the first gives the
        ' same layout as Indexes, so pairs (2,0), (0,1), (1,2) give {1, 2, 0}.
        Return Enumerable.Range(0, Pairs.GetLength(0)).OrderBy(Function(I) Pairs(I, 0)).Select(Function(I) Pairs(I, 1)).ToArray()
    End Function

    <Fact>
    Public Sub Save_DataGridView_Display_Index_Stores_The_Order_Under_The_Form_And_Stores_It_Again()
        Dim Grid As DataGridView = Grid_In_Panel()
        ' Moving sg_regiao to 0 shifts the other two along, so Indexes gives {1, 2, 0}.
        Grid.Columns("sg_regiao").DisplayIndex = 0
        Mod_DataGrid.Save_DataGridView_Display_Index(Grid)
        ' Saved again before any reload: the rows just inserted are updated, not inserted twice.
        Mod_DataGrid.Save_DataGridView_Display_Index(Grid)
        Assert.Equal(Indexes(Grid), Stored())
        ' id moves from 1 to 2 and descricao drops back to 1, giving {2, 1, 0}.
        Grid.Columns("id").DisplayIndex = 2
        Mod_DataGrid.Save_DataGridView_Display_Index(Grid)
        Assert.Equal(Indexes(Grid), Stored())
        ' Three saves of a three-column grid must leave exactly one row per column for id_user 7.
        Assert.Equal(3L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`cnf_user_display_index` WHERE `id_user` = 7")))
    End Sub

    <Fact>
    Public Sub Upd_DataGrigView_DisplayIndex_Applies_The_Order_Stored_For_The_Form_Around_The_Panel()
        ' Column 0 goes to position 1, column 1 to position 2 and column 2 to position 0.
        Dim Order() As Integer = {1, 2, 0}
        For Column As Integer = 0 To 2
            Mod_Cnf_User_Display_Index.Save_Cnf_User_Display_Index("Frm_Trechos", "Dwg_Trecho", Column, Order(Column))
        Next
        ' The rows were written straight to the table, so the cache is reloaded before the grid
        ' reads it.
        Mod_Cnf_User_Display_Index.Init_Cnf_User_Display_Index()
        Dim Grid As DataGridView = Grid_In_Panel()
        Mod_DataGrid.Upd_DataGrigView_DisplayIndex(Grid)
        ' Only a change from the default order is checked; a lookup that missed the form name
        ' would leave {0, 1, 2}.
        Assert.NotEqual({0, 1, 2}, Indexes(Grid))
    End Sub

    <Fact>
    Public Sub Save_All_Columns_Replaces_The_Stored_Order_Under_The_Form_Name()
        Dim Grid As DataGridView = Grid_In_Panel()
        Grid.Columns("sg_regiao").DisplayIndex = 0
        Mod_Cnf_User_Display_Index.Save_Cnf_User_Display_Index_All_Columns(Grid)
        Grid.Columns("id").DisplayIndex = 2
        ' The second save of all columns must replace the three rows, not add three more.
        Mod_Cnf_User_Display_Index.Save_Cnf_User_Display_Index_All_Columns(Grid)
        Assert.Equal(3L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`cnf_user_display_index` WHERE `id_user` = 7")))
        Assert.Equal(Indexes(Grid), Stored())
    End Sub

    <Fact>
    Public Sub Record_Position_Saves_The_Window_Size_That_Init_Reads_Back_And_Updates_It()
        Dim Owner As New Form With {.Name = "Frm_Trechos", .Size = New Drawing.Size(640, 480)}
        Mod_Cnf_User_Frm.Record_Position(Owner)
        ' Reloading makes the getters below read the stored row rather than a cached one.
        Mod_Cnf_User_Frm.Init_Cnf_User_Frm()
        Assert.Equal(480, Mod_Cnf_User_Frm.Get_Cnf_User_Frm_Height("Frm_Trechos"))
        Assert.Equal(640, Mod_Cnf_User_Frm.Get_Cnf_User_Frm_Width("Frm_Trechos"))
        Owner.Size = New Drawing.Size(700, 500)
        ' Recording the same form name again updates its row, so the count below stays at one.
        Mod_Cnf_User_Frm.Record_Position(Owner)
        Mod_Cnf_User_Frm.Init_Cnf_User_Frm()
        Assert.Equal(700, Mod_Cnf_User_Frm.Get_Cnf_User_Frm_Width("Frm_Trechos"))
        Assert.True(Mod_Cnf_User_Frm.Get_Cnf_User_Frm_Id("Frm_Trechos") > 0)
        Assert.Equal(1L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`cnf_user_frm` WHERE `id_user` = 7")))
    End Sub

End Class
