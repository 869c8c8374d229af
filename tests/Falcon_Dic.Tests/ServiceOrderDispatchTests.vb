''' <summary>Service orders: board grids, sector/team/collaborator lists, dispatch, vehicles and mileage.</summary>
Public Class ServiceOrderDispatchTests

    ''' <summary>
    ''' Every test starts from the same fixed rows. The process tables are emptied, and the sectors,
    ''' collaborators, teams, brand, model and vehicles with ids 701 and 702 are rewritten.
    ''' Exact-content assertions therefore hold whatever earlier tests left behind.
    ''' </summary>
    Public Sub New()
        Db.Open()
        ' The host names the other schemas at start-up; the column caches are keyed by them.
        If Clas_Main.Integracao.BD_Medicao = "" Then Clas_Main.Integracao.BD_Medicao = "falcon_medicao"
        If Clas_Main.Integracao.BD_Vida = "" Then Clas_Main.Integracao.BD_Vida = "falcon_vida"
        ' Emptying these tables lets later tests assert exact lists: a single team in process
        ' after a dispatch, no team without a vehicle when nothing was dispatched, and zero
        ' vehicle links after a refused allocation. The os table is not emptied, so order lists
        ' are narrowed to the test's own ids.
        For Each Table As String In {"processo_operacao", "processo_os", "processo_equipe", "processo_equipe_col", "processo_equipe_vei", "processo_veiculo_mov", "processo_veiculo_grid"}
            Db.Exec("DELETE FROM `falcon`.`" & Table & "`")
        Next
        ' Sector 701 carries the team flag and 702 does not; the list test expects 701 to come out
        ' checked and 702 unchecked.
        Db.Exec("REPLACE INTO `falcon`.`setor` (`id`, `sigla`, `descricao`, `equipe`) VALUES (701, 'OPE', 'Operação', 1), (702, 'ADM', 'Administração', 0)")
        ' Collaborator 701 gets a 4x3 red PNG as photo and 702 gets none, which the photo test
        ' tells apart by colour.
        Db.Exec("REPLACE INTO `falcon`.`colaborador` (`id`, `sigla`, `descricao`, `id_setor`, `sg_setor`, `ds_setor`, `sg_profissao`, `ds_profissao`, `imagem_colaborador`) VALUES " &
                "(701, 'JSILVA', 'João Silva', 701, 'OPE', 'Operação', 'ELE', 'Eletricista', " & Png_Literal(4, 3) & "), " &
                "(702, 'MSOUZA', 'Maria Souza', 702, 'ADM', 'Administração', 'AUX', 'Auxiliar', NULL)")
        Db.Exec("REPLACE INTO `falcon`.`equipe` (`id`, `sigla`, `descricao`) VALUES (701, 'EQ1', 'Equipe 1'), (702, 'EQ2', 'Equipe 2')")
        ' equipe_col is filled with INSERT, not REPLACE, so the earlier memberships of both teams
        ' are removed first; otherwise each run would add another copy of the member row.
        Db.Exec("DELETE FROM `falcon`.`equipe_col` WHERE `id_equipe` IN (701, 702)")
        ' Only collaborator 701 belongs to team 701. Collaborator 702 is in no team, and team 702
        ' has no members.
        Db.Exec("INSERT INTO `falcon`.`equipe_col` (`id_equipe`, `id_colaborador`, `sg_colaborador`, `ds_colaborador`, `sg_setor`, `ds_setor`, `sg_profissao`, `ds_profissao`) VALUES " &
                "(701, 701, 'JSILVA', 'João Silva', 'OPE', 'Operação', 'ELE', 'Eletricista')")
        ' The brand logo is 5x2 and the model side image 7x3. These distinct sizes let the vehicle
        ' info test tell which picture box received which image.
        Db.Exec("REPLACE INTO `falcon`.`tipo_marca_veiculo` (`id`, `sigla`, `descricao`, `logo_marca`) VALUES (701, 'VW', 'Volkswagen', " & Png_Literal(5, 2) & ")")
        Db.Exec("REPLACE INTO `falcon`.`tipo_modelo_veiculo` (`id`, `sigla`, `descricao`, `id_tipo_marca_veiculo`, `imagem_lado`) VALUES (701, 'CRG', 'Cargo', 701, " & Png_Literal(7, 3) & ")")
        ' Vehicle 701 has a brand and model, an all-digit plate ending, 15000 km and munck 1.
        ' Vehicle 702 has no brand or model, a plate ending that contains a letter, and munck 0.
        ' Between them they drive both branches of the vehicle info test.
        Db.Exec("REPLACE INTO `falcon`.`veiculo` (`id`, `sigla`, `descricao`, `indicativo`, `placa`, `versao`, `id_tipo_marca_veiculo`, `id_tipo_modelo_veiculo`, `ds_tipo_modelo_veiculo`, `id_tipo_uso_veiculo`, `ds_tipo_uso_veiculo`, `km_atual`, `munck`) VALUES " &
                "(701, 'V01', 'Caminhão 1', 'V-01', 'ABC1234', '2.0', 701, 701, 'Cargo', 1, 'Operação', 15000, 1), " &
                "(702, 'V02', 'Picape 2', 'V-02', 'ABC1D23', '1.6', NULL, NULL, 'Picape', 1, 'Operação', 800, 0)")
        Mod_Search_Setting.Init_Search_Setting()
        Mod_Structure_Table.Init_Thread_Table_Structure()
    End Sub

    ''' <summary>A red PNG of the size given, as an SQL hex literal (test data).</summary>
    Private Shared Function Png_Literal(ByVal Width As Integer, ByVal Height As Integer) As String
        ' The bitmap and stream are disposed together when the outer Using ends. The Graphics is
        ' disposed before Save, so the red fill is complete when the PNG is written.
        Using Picture As New Drawing.Bitmap(Width, Height), Stream As New IO.MemoryStream
            Using Paint As Drawing.Graphics = Drawing.Graphics.FromImage(Picture)
                Paint.Clear(Drawing.Color.Red)
            End Using
            Picture.Save(Stream, Drawing.Imaging.ImageFormat.Png)
            ' BitConverter.ToString writes bytes as hyphen-separated upper-case hex pairs.
            ' Removing the hyphens and wrapping the result in X'…' gives a MySQL hex literal, so
            ' bytes 0A FF become X'0AFF', which is pasted into the seeding SQL as a blob value.
            Return "X'" & BitConverter.ToString(Stream.ToArray()).Replace("-", "") & "'"
        End Using
    End Function

    Private Shared Function Count(ByVal Table As String, ByVal Criterion As String) As Integer
        ' The criterion is pasted into the WHERE clause as given, so callers pass SQL fragments;
        ' "1 = 1" counts every row of the table.
        Return CInt(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`" & Table & "` WHERE " & Criterion))
    End Function

    Private Shared Function Keys(ByVal List As ListView) As List(Of String)
        ' Returns each item's Name, which is the key that Items(key) lookups and Items.Add(key,
        ' text, image) use, not the displayed text.
        Return List.Items.Cast(Of ListViewItem)().Select(Function(I) I.Name).ToList()
    End Function

    ''' <summary>A grid of the board on its form, read-only as the board shows it.</summary>
    Private Shared Function Board_Grid(ByVal Name As String) As DataGridView
        ' AllowUserToAddRows is off, so Rows holds only data rows with no trailing new-row entry.
        ' Full-row selection lets a test pick an order through Rows(0).Selected.
        Dim Grid As New DataGridView With {.Name = Name, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        Dim Form As New Form
        Form.Controls.Add(Grid)
        Return Grid
    End Function

    Private Shared Function Column_Values(ByVal Grid As DataGridView, ByVal Column As String) As List(Of String)
        ' Cells are read by column name, and an unknown name throws, so this also checks that the
        ' loader created that column.
        Return Grid.Rows.Cast(Of DataGridViewRow)().Select(Function(R) CStr(R.Cells(Column).Value)).ToList()
    End Function

    ''' <summary>The team list of the board with the team given checked.</summary>
    Private Shared Function Team_List(ByVal Checked_Team As String) As ListView
        Dim List As New ListView With {.Name = "Lvw_Equipe", .CheckBoxes = True}
        Mod_Ordem_Servico.Carrega_LisView_Equipe(List, 300)
        ' Items(key) returns Nothing for an unknown key, so a team missing from the loaded list
        ' fails here with a NullReferenceException.
        List.Items(Checked_Team).Checked = True
        Return List
    End Function

    ''' <summary>Dispatches team 701 to a new order through Insert_Processo_Operacao; the operation's id.</summary>
    Private Shared Function Dispatch(ByVal Id_Os As Double) As Double
        ' Txt_Id starts at 0 and is read back afterwards, because a successful insert leaves the
        ' new operation id in it. The order id and sub-order 1 name the order to dispatch, and the
        ' picker's value becomes the order's dispatch time.
        Dim Campos As Control() = {ServiceOrderTests.Box(Of TextBox)("Txt_Id", "0"), ServiceOrderTests.Box(Of TextBox)("Txt_Id_Os", CStr(Id_Os)),
                                   ServiceOrderTests.Box(Of TextBox)("Txt_Id_Os_Sub", "1"), New DateTimePicker With {.Name = "Dtp_Dt_Processo", .Value = New Date(2024, 7, 1, 7, 0, 0)},
                                   ServiceOrderTests.Box(Of TextBox)("Txt_Observacao", "Saída cedo")}
        Dim Ok As Boolean = False
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Processo_Operacao(Campos, Team_List("701")))
        ' On failure the joined messages become the assertion text, so the cause shows in the test
        ' report.
        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Return CDbl(Campos(0).Text)
    End Function

    <Fact>
    Public Sub Board_Grids_List_Orders_By_Stage()
        ' Both orders start pending. The second is then given operacao = 1, the released state, so
        ' the pending and released criteria split the two.
        Dim Pending As Double = ServiceOrderTests.New_Order()
        Dim Released As Double = ServiceOrderTests.New_Order()
        Db.Exec("UPDATE `falcon`.`os` SET `operacao` = 1 WHERE `id` = " & Released)
        Dim Grid As DataGridView = Board_Grid("Dgv_Vw_Operacao_Os")

        ' The pending criterion must list the untouched order and leave out the released one, with
        ' no message raised while loading.
        Ui.Run_Answering(Sub() Mod_Ordem_Servico.Load_DataGridView_Operacao_Os(Grid, "", Mod_Ordem_Servico.Get_Operacao_Criterio_Os_Pendente()))
        Assert.Empty(Ui.Messages)
        Assert.True(Grid.Columns.Count > 0, "no columns")
        ' The first column's header is OS, which shows the loader sets captions and not only data.
        Assert.Equal("OS", Grid.Columns(0).HeaderText)
        Assert.Contains(CStr(Pending), Column_Values(Grid, "id"))
        Assert.DoesNotContain(CStr(Released), Column_Values(Grid, "id"))

        ' A search text without "=" is looked for in the filter columns, on top of the fixed rule.
        Ui.Run_Answering(Sub() Mod_Ordem_Servico.Load_DataGridView_Operacao_Os(Grid, "Pod", Mod_Ordem_Servico.Get_Operacao_Criterio_OS_Liberada()))
        ' Orders from other tests stay in the table, so only this test's two ids are kept before
        ' comparing. Both orders have service 'Poda', which contains 'Pod', so the search keeps
        ' both and the released rule leaves only the released one.
        Assert.Equal(New String() {CStr(Released)}, Column_Values(Grid, "id").Where(Function(V) V = CStr(Released) OrElse V = CStr(Pending)).ToArray())
    End Sub

    <Fact>
    Public Sub Lists_Show_Sectors_Their_Collaborators_Team_Members_And_Photos()
        Dim Setores As New ListView With {.Name = "Lvw_Setor", .CheckBoxes = True}
        Mod_Ordem_Servico.Carrega_ListView_Setores(Setores)
        ' The checked state follows the sector's team flag seeded in the constructor. The item
        ' text is the sector description, not its code.
        Assert.True(Setores.Items("701").Checked)
        Assert.False(Setores.Items("702").Checked)
        Assert.Equal("Operação", Setores.Items("701").Text)

        Dim Colaboradores As New ListView With {.Name = "Lvw_Colaborador", .View = View.Details}
        ' The criterion is built from the checked sectors, so only collaborators of sector 701 are
        ' listed. The result is narrowed to the two seeded ids because other collaborators may
        ' exist.
        Mod_Ordem_Servico.Carrega_ListView_Colaborador(Colaboradores, 300, Mod_Ordem_Servico.Get_Criterio_ListView_Setor_Colaborador(Setores))
        Assert.Equal(New String() {"701"}, Keys(Colaboradores).Where(Function(K) K = "701" OrElse K = "702").ToArray())
        ' The details text joins the collaborator's code, name, sector description and profession
        ' description with " - ".
        Assert.Equal("JSILVA - João Silva - Operação - Eletricista", Colaboradores.Items("701").Text)

        Dim Membros As New ListView With {.Name = "Lvw_Equipe_Col", .View = View.LargeIcon}
        ' Team 701 has exactly one member, shown as collaborator code, sector code and profession
        ' code on three lines.
        Ui.Run_Answering(Sub() Mod_Services_Order.Load_LisView_Team_Collaborator(Membros, 300, Mod_Services_Order.Get_Criterion_Id_Team(701)))
        Assert.Empty(Ui.Messages)
        Assert.Equal("JSILVA" & vbNewLine & "OPE" & vbNewLine & "ELE", Assert.Single(Membros.Items.Cast(Of ListViewItem)()).Text)

        ' Photos are keyed by collaborator; one without a photo gets a blank picture.
        Dim Fotos As New ImageList
        Ui.Run_Answering(Sub() Mod_Services_Order.Load_ImageList_Collaborator(Fotos))
        Assert.Empty(Ui.Messages)
        ' Pixel (8, 8) lies outside a 4x3 picture, so this reads the image as the list stores it.
        ' An ImageList holds images at its ImageSize, 16x16 by default, scaled here from the red
        ' photo.
        Assert.Equal(Drawing.Color.Red.ToArgb(), CType(Fotos.Images("701"), Drawing.Bitmap).GetPixel(8, 8).ToArgb())
        ' Collaborator 702 has a NULL photo, yet its key still resolves to a picture, and that
        ' picture is not red.
        Assert.NotEqual(Drawing.Color.Red.ToArgb(), CType(Fotos.Images("702"), Drawing.Bitmap).GetPixel(8, 8).ToArgb())
        ' The special description gives the same three-line text used for the team member items.
        Assert.Equal("JSILVA" & vbNewLine & "OPE" & vbNewLine & "ELE", Mod_Ordem_Servico.Get_Descricao_Colaborador_Especial(701))
    End Sub

    <Fact>
    Public Sub Dispatch_Writes_Operation_Order_Team_And_Members_And_Puts_The_Order_In_Operation()
        Dim Id_Os As Double = ServiceOrderTests.New_Order()
        ' Team 701 is dispatched to a fresh pending order, and the new operation id is kept for
        ' the checks below.
        Dim Id_Processo As Double = Dispatch(Id_Os)

        Assert.True(Id_Processo > 0, "id")
        Assert.Equal("Saída cedo", CStr(Db.Scalar("SELECT `observacao` FROM `falcon`.`processo_operacao` WHERE `id` = " & Id_Processo)))
        ' A single link row ties the operation to the order, with the picker's time as its
        ' dispatch time.
        Assert.Equal(1, Count("processo_os", "`id_processo_operacao` = " & Id_Processo & " AND `id_os` = " & Id_Os & " AND `dt_processo_os` = '2024-07-01 07:00:00'"))
        Assert.Equal(1, Count("processo_equipe", "`id_processo_operacao` = " & Id_Processo & " AND `sg_equipe` = 'EQ1'"))
        ' The member row carries the team description copied from equipe, not only the team id.
        Assert.Equal(1, Count("processo_equipe_col", "`id_processo_operacao` = " & Id_Processo & " AND `id_colaborador` = 701 AND `ds_equipe` = 'Equipe 1'"))
        ' Dispatch moves operacao to 2 and the sub-status code to EOP; a released order, by
        ' contrast, has operacao 1.
        Assert.Equal(2, CInt(Db.Scalar("SELECT `operacao` FROM `falcon`.`os` WHERE `id` = " & Id_Os)))
        Assert.Equal("EOP", CStr(Db.Scalar("SELECT `sg_tipo_situacao_sub_os` FROM `falcon`.`os` WHERE `id` = " & Id_Os)))

        ' The dispatched team is now in force, and it has no vehicle yet.
        Dim Em_Processo As New ListView With {.Name = "Lvw_Processo_Equipe"}
        Mod_Ordem_Servico.Carrega_Processo_Equipe(Em_Processo)
        ' Only team 701 is in process, because the constructor emptied the process tables.
        Assert.Equal(New String() {"701"}, Keys(Em_Processo).ToArray())
        Assert.True(Mod_Ordem_Servico.Valida_Existe_Equipes_Alocadas_Sem_Veiculo(), "team without vehicle")

        Dim Grid As DataGridView = Board_Grid("Dgv_Vw_Processo_Operacao_Equipe_Os")
        ' Filtered by the checked team, the grid shows exactly the order just dispatched.
        Ui.Run_Answering(Sub() Mod_Ordem_Servico.Load_Os_Processo_Operacao_Equipe_Os(Grid, Mod_Ordem_Servico.Get_Criterio_ListView_Equipe(Team_List("701"))))
        Assert.Equal(New String() {CStr(Id_Os)}, Column_Values(Grid, "id_os").ToArray())
    End Sub

    <Fact>
    Public Sub Team_Checks_Find_Members_Of_Other_Teams_And_On_The_List()
        ' Collaborator 702, in no team, gives True against team 701; collaborator 701, a member of
        ' team 701, gives False.
        Assert.True(Mod_Ordem_Servico.Valida_Colaborador_Outra_Equipe(702, 701))
        Assert.False(Mod_Ordem_Servico.Valida_Colaborador_Outra_Equipe(701, 701))
        Dim Lista As New ListView
        Lista.Items.Add("702", "Maria", "")
        ' The collaborator is found by item key. With only key 702 present the answer is False;
        ' after key 701 is added it is True.
        Assert.False(Mod_Ordem_Servico.Valida_Equipe_Col_Existe_ListView(701, Lista))
        Lista.Items.Add("701", "João", "")
        Assert.True(Mod_Ordem_Servico.Valida_Equipe_Col_Existe_ListView(701, Lista))
        ' Nothing is dispatched in this test and the constructor emptied the process tables, so no
        ' team is allocated and the check is False.
        Assert.False(Mod_Ordem_Servico.Valida_Existe_Equipes_Alocadas_Sem_Veiculo())
    End Sub

    <Fact>
    Public Sub Vehicle_Allocation_Links_The_Team_Records_Mileage_And_Moves_The_Vehicle_Lists()
        Dim Id_Processo As Double = Dispatch(ServiceOrderTests.New_Order())
        Dim Grid As DataGridView = Board_Grid("Dgv_Vw_Processo_Operacao_Equipe_Os")
        Dim Equipes As ListView = Team_List("701")
        Ui.Run_Answering(Sub() Mod_Ordem_Servico.Load_Os_Processo_Operacao_Equipe_Os(Grid, Mod_Ordem_Servico.Get_Criterio_ListView_Equipe(Equipes)))
        ' The grid holds only this test's order, and its row is selected as it would be on the
        ' board.
        Grid.Rows(0).Selected = True
        Dim Saida As New CheckBox With {.Checked = True}
        ' The picker carries 50 seconds, but the stored movement time checked below is 14:35:00,
        ' so seconds are not kept.
        Dim Hora As New DateTimePicker With {.Value = New Date(2024, 7, 1, 14, 35, 50)}
        Dim Ok As Boolean = False

        ' Vehicle 701 is allocated with a reading of 15230 against the label's 15000, the current
        ' km seeded in the constructor: 15230 - 15000 = 230 km.
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Processo_Equipe_Vei(701, Equipes, Grid, Saida, Hora, New TextBox With {.Name = "Txt_Km", .Text = "15230"}, New Label With {.Text = "15000"}))

        Assert.True(Ok, String.Join(" | ", Ui.Messages))
        Assert.Equal(1, Count("processo_equipe_vei", "`id_processo_operacao` = " & Id_Processo & " AND `id_equipe` = 701 AND `id_veiculo` = 701 AND `sg_veiculo` = 'V01'"))
        Assert.Equal(230, CInt(Db.Scalar("SELECT `km_total` FROM `falcon`.`processo_veiculo_mov` WHERE `id_veiculo` = 701")))
        Assert.Equal("14:35:00", CDate(Db.Scalar("SELECT `dt_processo_vei_mov` FROM `falcon`.`processo_veiculo_mov` WHERE `id_veiculo` = 701")).ToString("HH:mm:ss"))
        ' The vehicle grid row keeps the last reading, 15230, under KM and the operation id under
        ' PR. Its rule moves to 2, and the first movement has type 1.
        Assert.Equal(15230.0, Mod_Ordem_Servico.Get_Processo_Veiculo_Grid(701, "KM"))
        Assert.Equal(Id_Processo, Mod_Ordem_Servico.Get_Processo_Veiculo_Grid(701, "PR"))
        Assert.Equal(2.0, Mod_Ordem_Servico.Get_Regra_Processo_Veiculo_Grid(701))
        Assert.Equal(1.0, Mod_Ordem_Servico.Get_Ultimo_Id_Tipo_Km_Movimento(701))
        ' The team now has a vehicle, so the True given right after dispatch becomes False.
        Assert.False(Mod_Ordem_Servico.Valida_Existe_Equipes_Alocadas_Sem_Veiculo())

        ' The next reading moves the vehicle's stage on.
        Assert.True(Mod_Ordem_Servico.Insert_Processo_Veiculo_Mov(Id_Processo, 701, New Date(2024, 7, 1, 18, 0, 0), 2, 15300, 15230))
        Assert.Equal(2.0, Mod_Ordem_Servico.Get_Processo_Veiculo_Grid(701, "TKM"))
        Assert.Equal(3.0, Mod_Ordem_Servico.Get_Regra_Processo_Veiculo_Grid(701))
        Assert.Equal("ZF - Zero finalizado", Mod_Ordem_Servico.Get_Descricao_Tipo_Km_Movimento(2))

        Dim Historico As DataGridView = Board_Grid("Dgv_Processo_Veiculo_Mov")
        Ui.Run_Answering(Sub() Mod_Ordem_Servico.Load_Historico_Processo_Veiculo_Mov(Historico, Mod_Ordem_Servico.Get_Criterio_Id_Veiculo(701)))
        ' The history lists both movements in insertion order, 230 then 70.
        Assert.Equal(New String() {"230", "70"}, Column_Values(Historico, "km_total").ToArray())

        ' In use: vehicles linked to the team; in the yard: the others.
        Dim Em_Processo As New ListView With {.Name = "Lvw_Processo_Equipe", .CheckBoxes = True}
        Mod_Ordem_Servico.Carrega_Processo_Equipe(Em_Processo)
        Em_Processo.Items("701").Checked = True
        Dim Em_Uso As New ListView With {.Name = "Lvw_Vw_Veiculo_Operacao_Em_Uso"}
        Mod_Ordem_Servico.Carrega_Veiculos_Uso(Em_Uso, Mod_Ordem_Servico.Get_Criterio_Processo_Equipe(Em_Processo))
        Assert.Equal(New String() {"701"}, Keys(Em_Uso).ToArray())
        ' The item text is the indicativo, plate and code on three lines joined with vbCrLf.
        Assert.Equal("V-01" & vbCrLf & "ABC1234" & vbCrLf & "V01", Em_Uso.Items("701").Text)
        Dim No_Patio As New ListView With {.Name = "Lvw_Vw_Veiculo_Operacao_No_Patio"}
        ' The yard list must keep vehicle 702, which has no link, and leave out 701.
        Mod_Ordem_Servico.Carrega_Veiculos_Patio(No_Patio, "", Mod_Ordem_Servico.Get_Criterio_ListView_Existe_Processo_Veiculo())
        Assert.Contains("702", Keys(No_Patio))
        Assert.DoesNotContain("701", Keys(No_Patio))
    End Sub

    <Fact>
    Public Sub Vehicles_In_Use_Load_With_Only_The_Operation_Criterion_And_Give_Their_Newest_Movement_Type()
        ' A link is inserted directly, with no operation and no movement, so the in-use list is
        ' shown to need only the existence criterion.
        Db.Exec("INSERT INTO `falcon`.`processo_equipe_vei` (`id_equipe`, `id_veiculo`, `situacao`) VALUES (701, 701, 1)")
        Dim Em_Uso As New ListView With {.Name = "Lvw_Vw_Veiculo_Operacao_Em_Uso"}
        Ui.Run_Answering(Sub() Mod_Ordem_Servico.Carrega_Veiculos_Uso(Em_Uso, "", Mod_Ordem_Servico.Get_Criterio_ListView_Existe_Processo_Veiculo()))
        Assert.Equal(New String() {"701"}, Keys(Em_Uso).ToArray())
        ' Two movements are added for vehicle 701, type 1 then type 2, and the one inserted last
        ' decides the answer, 2.
        Db.Exec("INSERT INTO `falcon`.`processo_veiculo_mov` (`id_processo_operacao`, `id_veiculo`, `id_tipo_km_movimento`) VALUES (10, 701, 1), (11, 701, 2)")
        Assert.Equal(2.0, Mod_Ordem_Servico.Get_Ultimo_Id_Tipo_Km_Movimento(701))
    End Sub

    <Fact>
    Public Sub Vehicle_Allocation_Without_Mileage_Or_Team_Writes_Nothing()
        Dispatch(ServiceOrderTests.New_Order())
        Dim Grid As DataGridView = Board_Grid("Dgv_Vw_Processo_Operacao_Equipe_Os")
        Dim Ok As Boolean = True
        ' With Txt_Km empty the call returns False, and a message mentions Km.
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Processo_Equipe_Vei(701, Team_List("701"), Grid, New CheckBox With {.Checked = True}, New DateTimePicker, New TextBox With {.Name = "Txt_Km"}, New Label))
        Assert.False(Ok)
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Km"))

        ' Two teams checked: no team is chosen, nothing is linked, and the call still succeeds.
        Dim Two As ListView = Team_List("701")
        ' Team 702 is checked as well as 701.
        Two.Items("702").Checked = True
        Ui.Run_Answering(Sub() Ok = Mod_Ordem_Servico.Insert_Processo_Equipe_Vei(701, Two, Grid, New CheckBox, New DateTimePicker, New TextBox, New Label))
        Assert.True(Ok)
        ' The constructor emptied this table, so a count of zero means neither call linked
        ' anything.
        Assert.Equal(0, Count("processo_equipe_vei", "1 = 1"))
    End Sub

    <Fact>
    Public Sub Load_Info_Veiculo_Shows_Brand_Model_Plate_And_Details()
        Dim Pictures As PictureBox() = {New PictureBox With {.Name = "Pbx_Tipo_Marca_Veiculo"}, New PictureBox With {.Name = "Pbx_Tipo_Modelo_Veiculo"}, New PictureBox With {.Name = "Pbx_Placa"}}
        Dim Labels As Label() = {New Label With {.Name = "Lbl_Placa"}, New Label With {.Name = "Lbl_Ds_Tipo_Modelo_Veiculo"}, New Label With {.Name = "Lbl_Km_Atual"}, New Label With {.Name = "Lbl_Munck"}}

        ' The picture boxes and labels carry the names the loader fills, here for vehicle 701.
        Mod_Principal.Load_Info_Veiculo(701, Pictures, Labels)

        Assert.Equal(New Drawing.Size(5, 2), Pictures(0).Image.Size)
        Assert.Equal(New Drawing.Size(7, 3), Pictures(1).Image.Size)
        ' The plate picture comes out 256x92, while the brand and model images keep their seeded
        ' sizes.
        Assert.Equal(New Drawing.Size(256, 92), Pictures(2).Image.Size)
        ' Plate ABC1234 is shown with a hyphen after the first three characters, and its all-digit
        ' ending gives a Gainsboro background.
        Assert.Equal("ABC-1234", Labels(0).Text)
        Assert.Equal(Drawing.Color.Gainsboro, Labels(0).BackColor)
        Assert.Equal("Cargo", Labels(1).Text)
        ' The expected text is formatted the same way, so the group separator follows the current
        ' culture: 15000 becomes 15,000 or 15.000.
        Assert.Equal(Format(15000, "#,0."), Labels(2).Text)
        ' munck 1 gives "Com Munck"; vehicle 702's 0 gives "Sem Munck" below.
        Assert.Equal("Com Munck", Labels(3).Text)

        ' A plate whose last four are not all digits takes the other model, on white.
        Mod_Principal.Load_Info_Veiculo(702, Pictures, Labels)
        ' Vehicle 702 has no brand, so the brand picture box ends with no image.
        Assert.Null(Pictures(0).Image)
        Assert.Equal("ABC-1D23", Labels(0).Text)
        Assert.Equal(Drawing.Color.White, Labels(0).BackColor)
        Assert.Equal("Sem Munck", Labels(3).Text)
    End Sub

End Class
