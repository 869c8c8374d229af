Imports System.Drawing.Imaging
Imports System.Globalization

''' <summary>Fonts, and the pictures kept in the image columns of a table.</summary>
Partial Public Module Mod_Hand

    ''' <summary>
    ''' The font of a family and size, with each style flag set to 1 turning bold, italic,
    ''' underline or strikeout on. No family gives the default one, no size 8.25.
    ''' </summary>
    Public Function Get_Font(ByVal Font_Name As String, ByVal Font_Size As Double, ByVal Bold As Integer, ByVal Italic As Integer, ByVal Underline As Integer, ByVal Strikeout As Integer) As Font
        Dim Style As FontStyle = FontStyle.Regular
        If Bold = 1 Then Style = Style Or FontStyle.Bold
        If Italic = 1 Then Style = Style Or FontStyle.Italic
        If Underline = 1 Then Style = Style Or FontStyle.Underline
        If Strikeout = 1 Then Style = Style Or FontStyle.Strikeout
        Dim Family As String = If(Font_Name Is Nothing OrElse Font_Name.Trim = "", SystemFonts.DefaultFont.FontFamily.Name, Font_Name.Trim)
        Return New Font(Family, CSng(If(Font_Size > 0, Font_Size, 8.25)), Style)
    End Function

    ''' <summary>
    ''' Shows in the picture box the picture of the field of row Id of the table (and the
    ''' criterion, when given); an empty box when the row or its picture is missing.
    ''' </summary>
    Public Sub Get_PictureBox(ByVal Id As Double, ByVal Table_Name As String, ByVal Picture_Box As PictureBox, ByVal Field As String, ByVal Criterion As String, ByVal Schema_Name As String)
        Dim Rs As New ADODB.Recordset
        Dim Picture As Image = Nothing
        If Clas_MySQL.Query_Consult("SELECT `" & Field.Replace("`", "") & "` FROM " & Qualified_Table(Table_Name, Schema_Name) &
                                    " WHERE `id` = " & Id_Text(Id) & If(Criterion Is Nothing OrElse Criterion.Trim = "", "", " AND (" & Criterion & ")") & " LIMIT 1", Rs, False) Then
            If Not Rs.EOF Then Picture = Picture_Of(TryCast(Rs.Fields(0).Value, Byte()))
            Rs.Close()
        End If
        Picture_Box.Image = Picture
    End Sub

    ''' <summary>Stores the picture of the key in the image list into the field of row Id of the table; nothing when the id or the picture is missing.</summary>
    Public Sub Save_Image_Image_List(ByVal Id As Double, ByVal Image_List As ImageList, ByVal Key As String, ByVal Field As String, ByVal Table_Name As String, ByVal Schema_Name As String)
        If Image_List Is Nothing OrElse Not Image_List.Images.ContainsKey(Key) Then Return
        Save_Image(Id, Image_List.Images(Key), Field, Table_Name, Schema_Name)
    End Sub

    ''' <summary>Stores the picture of the picture box into the field of row Id of the table; nothing when the id or the picture is missing.</summary>
    Public Sub Save_Image_Picture_Box(ByVal Id As Double, ByVal Picture_Box As PictureBox, ByVal Field As String, ByVal Table_Name As String, ByVal Schema_Name As String)
        If Picture_Box Is Nothing Then Return
        Save_Image(Id, Picture_Box.Image, Field, Table_Name, Schema_Name)
    End Sub

    ''' <summary>Writes the picture (in its own format, PNG for pictures made in memory) into the field of row Id; the bytes travel as a parameter.</summary>
    Private Sub Save_Image(ByVal Id As Double, ByVal Picture As Image, ByVal Field As String, ByVal Table_Name As String, ByVal Schema_Name As String)
        If Id <= 0 OrElse Picture Is Nothing Then Return
        Dim Format As ImageFormat = Picture.RawFormat
        If Format Is Nothing OrElse Format.Guid = ImageFormat.MemoryBmp.Guid OrElse ImageCodecInfo.GetImageEncoders().All(Function(E) E.FormatID <> Format.Guid) Then Format = ImageFormat.Png
        Dim Bytes() As Byte
        Using Stream As New IO.MemoryStream
            Picture.Save(Stream, Format)
            Bytes = Stream.ToArray()
        End Using
        Dim Rs As New ADODB.Recordset
        If Clas_MySQL.Query_Consult("SELECT `id`, `" & Field.Replace("`", "") & "` FROM " & Qualified_Table(Table_Name, Schema_Name) & " WHERE `id` = " & Id_Text(Id), Rs, False) Then
            If Not Rs.EOF Then
                Rs.Fields(1).Value = Bytes
                Rs.Update()
            End If
            Rs.Close()
        End If
    End Sub

    Private Function Id_Text(ByVal Id As Double) As String
        Return CLng(Id).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A copy of the picture in the bytes, Nothing when they hold none.</summary>
    Friend Function Picture_Of(ByVal Bytes() As Byte) As Image
        If Bytes Is Nothing OrElse Bytes.Length = 0 Then Return Nothing
        Try
            Using Stream As New IO.MemoryStream(Bytes)
                Using Source As Image = Image.FromStream(Stream)
                    Return New Bitmap(Source)
                End Using
            End Using
        Catch ex As ArgumentException
            Return Nothing
        End Try
    End Function

End Module
