''' <summary>ListView and ImageList from tables, images saved back, and a control resized by dragging its edge.</summary>
Public Class GridListTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before the constructor, so this captures the schema names before the
    ''' constructor overwrites them. Dispose puts them back.
    ''' </summary>
    Private ReadOnly Schemas() As String = {Clas_Main.Integracao.BD_Medicao, Clas_Main.Integracao.BD_Vida}

    Public Sub New()
        Db.Open()
        Clas_Main.Integracao.BD_Medicao = "medicao"
        Clas_Main.Integracao.BD_Vida = "vida"
        ' Ids 901-903 are recreated so each test starts with two active collaborators and one
        ' inactive one (903).
        Db.Exec("DELETE FROM `falcon`.`colaborador` WHERE `id` IN (901, 902, 903)")
        Db.Exec("INSERT INTO `falcon`.`colaborador` (`id`, `sigla`, `descricao`, `ativo`) VALUES (901, 'ANA', 'Ana Lima', 1), (902, 'BRU', 'Bruno Reis', 1), (903, 'CAI', 'Caio Inativo', 0)")
        ' The table-structure cache that the loaders read is rebuilt after the rows change.
        Mod_Structure_Table.Init_Thread_Table_Structure()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clas_Main.Integracao.BD_Medicao = Schemas(0)
        Clas_Main.Integracao.BD_Vida = Schemas(1)
    End Sub

    ''' <summary>
    ''' Draws a solid 8x8 bitmap and encodes it as PNG. A fresh image is read from a copy of the
    ''' bytes, because Image.FromStream needs its stream open while the image lives, and the Using
    ''' disposes the original stream.
    ''' </summary>
    Private Shared Function Png(ByVal Colour As Drawing.Color) As Drawing.Image
        Using Picture As New Drawing.Bitmap(8, 8), Stream As New IO.MemoryStream
            Using G As Drawing.Graphics = Drawing.Graphics.FromImage(Picture)
                G.Clear(Colour)
            End Using
            Picture.Save(Stream, Drawing.Imaging.ImageFormat.Png)
            Return Drawing.Image.FromStream(New IO.MemoryStream(Stream.ToArray()))
        End Using
    End Function

    Private Shared Function Stored(ByVal Id As Integer) As Byte()
        ' Returns the stored blob of one collaborator, or Nothing when no row is found.
        Return CType(Db.Scalar("SELECT `imagem_colaborador` FROM `falcon`.`colaborador` WHERE `id` = " & Id), Byte())
    End Function

    ''' <summary>A PNG file ends with its IEND chunk; nothing may follow it.</summary>
    Private Shared Sub Assert_Whole_Png(ByVal Bytes() As Byte)
        ' The stored blob fails the check if anything follows the last eight bytes of the file or
        ' if it was cut short.
        Assert.Equal(New Byte() {&H49, &H45, &H4E, &H44, &HAE, &H42, &H60, &H82}, Bytes.Skip(Bytes.Length - 8).ToArray())
    End Sub

    <Fact>
    Public Sub Images_Saved_From_ImageList_And_PictureBox_Are_Whole_And_Load_Back_Into_Lists()
        Dim Source As New ImageList
        Source.Images.Add("901", Png(Drawing.Color.Red))
        ' Both saves run under Run_Answering so any message box is answered. Assert.Empty then
        ' shows that no message was raised.
        Ui.Run_Answering(Sub()
                             Clas_Pad_Pesq.Salva_Imagem_ImageList(901, Source, "falcon", "colaborador", "901", "imagem_colaborador")
                             Clas_Pad_Pesq.Salva_Imagem_PictureBox(902, New PictureBox With {.Image = Png(Drawing.Color.Blue)}, "falcon", "colaborador", "imagem_colaborador")
                         End Sub)
        Assert.Empty(Ui.Messages)
        Assert_Whole_Png(Stored(901))
        Assert_Whole_Png(Stored(902))

        Dim Images As New ImageList
        ' The extra AND criterion limits the load to 901 and 902, and each image is keyed by its
        ' id as text.
        Clas_Pad_Pesq.Load_ImagemList(Images, "colaborador", "imagem_colaborador", "falcon", " AND `id` IN (901, 902)")
        Assert.Equal({"901", "902"}, Images.Images.Keys.Cast(Of String)().ToArray())
        Dim Team As New ImageList
        Ui.Run_Answering(Sub() Mod_Query.Load_Imagem_List_From_Table(Team, "Igl_Colaborador", "imagem_colaborador", " AND `id` IN (901, 902)", "falcon"))
        Assert.Equal({"901", "902"}, Team.Images.Keys.Cast(Of String)().ToArray())
        ' After 901's image is cleared, reloading the collaborator images must still keep key 902.
        Db.Exec("UPDATE `falcon`.`colaborador` SET `imagem_colaborador` = NULL WHERE `id` = 901")
        Mod_Ordem_Servico.Carrega_Imagem_Colaborador(Images)
        Assert.True(Images.Images.ContainsKey("902"))
    End Sub

    <Fact>
    Public Sub ListViews_List_The_Active_Rows_With_Their_Image_Keys()
        Dim Single_List As New ListView With {.Name = "Lvw_Colaborador"}
        ' The criterion `lvw`.`id` > 900 keeps only the test rows, and inactive 903 is left out.
        ' Item text joins sigla and descricao with " - ", and the image key is the id.
        Ui.Run_Answering(Sub() Mod_Query.Load_ListView_Single(Single_List, "id", "descricao", "", {"sigla", "descricao"}, {"descricao"}, True, False, "`lvw`.`id` > 900", 300, "falcon"))
        Assert.Empty(Ui.Messages)
        Assert.Equal({"ANA - Ana Lima", "BRU - Bruno Reis"}, Single_List.Items.Cast(Of ListViewItem)().Select(Function(I) I.Text).ToArray())
        Assert.Equal("902", Single_List.Items(1).ImageKey)
        Dim Simple As New ListView With {.Name = "Lvw_Colaborador"}
        ' The simple list shows only descricao and stores the id in each item's Name.
        Clas_Pad_Pesq.Load_ListView_Simples(Simple, "falcon", "`lvw`.`id` > 900", "`id`", "`descricao`", "", False, Nothing, {"`descricao`"})
        Assert.Equal({"Ana Lima", "Bruno Reis"}, Simple.Items.Cast(Of ListViewItem)().Select(Function(I) I.Text).ToArray())
        Assert.Equal("901", Simple.Items(0).Name)
    End Sub

    ''' <summary>A panel whose mouse events the test raises, as the mouse would.</summary>
    Private Class Drag_Panel
        Inherits Panel
        ''' <summary>
        ''' Calls the protected OnMouse* methods directly, so the handlers that
        ''' Clas_Resizeable_Control attached run as for a left click with no real mouse.
        ''' </summary>
        Public Sub Mouse(ByVal Kind As String, ByVal X As Integer, ByVal Y As Integer)
            Dim E As New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0)
            Select Case Kind
                Case "down" : OnMouseDown(E)
                Case "up" : OnMouseUp(E)
                Case Else : OnMouseMove(E)
            End Select
        End Sub
    End Class

    <Fact>
    Public Sub Resizeable_Control_Follows_The_Dragged_Right_And_Bottom_Edges_Only_While_The_Button_Is_Down()
        ' The box spans x 20..220 and y 20..120 on the form, and Mouse takes coordinates inside
        ' the box.
        Dim Box As New Drag_Panel With {.Bounds = New Drawing.Rectangle(20, 20, 200, 100)}
        Using Owner As New Form With {.Size = New Drawing.Size(600, 400)}
            Owner.Controls.Add(Box)
            ' The form is shown so the box has a live handle before the resizer attaches.
            Owner.Show()
            Dim Resizer As New Clas_Resizeable_Control(Box)
            ' x = 198 of a 200-wide box is near the right edge, so the cursor turns to VSplit
            ' before any button is pressed.
            Box.Mouse("move", 198, 50)
            Assert.Equal(Cursors.VSplit, Box.Cursor)
            Box.Mouse("down", 198, 50)
            ' While the button is down the width follows the mouse x: 198 → 260 gives a width of
            ' 260.
            Box.Mouse("move", 260, 50)
            Assert.Equal(260, Box.Width)
            Box.Mouse("up", 260, 50)
            ' y = 99 is near the bottom of the 100-high box, so dragging to 150 sets the height to
            ' 150. The final move after release changes neither size and resets the cursor.
            Box.Mouse("move", 100, 99)
            Box.Mouse("down", 100, 99)
            Box.Mouse("move", 100, 150)
            Box.Mouse("up", 100, 150)
            Box.Mouse("move", 100, 50)
            Assert.Equal(New Drawing.Rectangle(20, 20, 260, 150), Box.Bounds)
            Assert.Equal(Cursors.Default, Box.Cursor)
        End Using
    End Sub

End Class
