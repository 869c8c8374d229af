''' <summary>Grids exported to a spreadsheet and spreadsheets opened back.</summary>
Public Class GridExportTests
    Implements IDisposable

    ''' <summary>
    ''' The grid name ends in Grid_Trecho, matching the table grid_trecho; the exported sheet is
    ''' named "grid_trecho" too.
    ''' </summary>
    Private Grid As New DataGridView With {.Name = "Dwg_Grid_Trecho"}
    ''' <summary>
    ''' A unique temporary folder per test instance keeps the exported files apart. Dispose deletes
    ''' it with all its contents.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "grid_export_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        GridData.Prepare()
        IO.Directory.CreateDirectory(Folder)
        GridData.Form_With_Controls(Grid)
        ' Rows are ordered by region and then id, giving ids 2, 3 (RU) then 1, 4 (UB).
        ' Replace_Headers then puts the search_setting friendly names into the headers.
        Ui.Run_Answering(Sub() Mod_DataGrid.Fill_DataGridView("SELECT `id`, `descricao`, `sg_regiao`, `vl_comprimento` FROM `falcon`.`grid_trecho` ORDER BY `sg_regiao`, `id`", Grid))
        Mod_DataGrid.Fill_DataGrigView_Replace_Headers(Grid, Nothing, {"grid_trecho"}, {"falcon"}, {""})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Answers a file dialog as a person would: picks the file type, types the file name and presses Save or Open.</summary>
    Private Shared Function Choose_File(ByVal Path As String, ByVal Filter_Index As Integer) As Action(Of Form)
        Return Sub(Dialog As Form)
                   ' Only the file dialog form is answered; any other form shown during the call
                   ' is ignored by this handler.
                   If Dialog.GetType().Name <> "DialogForm" Then Return
                   ' The exact type match leaves out ComboBox subclasses. The combo whose items
                   ' contain "(*." is the file type list, and the other one takes the file name.
                   Dim Combos = Dialog.Controls.OfType(Of ComboBox)().Where(Function(C) C.GetType() Is GetType(ComboBox)).ToList()
                   Dim Types As ComboBox = Combos.First(Function(C) C.Items.Cast(Of Object)().Any(Function(I) I.ToString.Contains("(*.")))
                   ' Filter_Index counts from 1, as file dialog filters do, while SelectedIndex
                   ' counts from 0.
                   Types.SelectedIndex = Filter_Index - 1
                   Combos.First(Function(C) C IsNot Types).Text = Path
                   Dialog.Controls.OfType(Of Button)().First(Function(B) B.Text = "Save" OrElse B.Text = "Open").PerformClick()
               End Sub
    End Function

    Private Function Open(ByVal Path As String, ByVal Filter_Index As Integer) As GemBox.Spreadsheet.ExcelFile
        Dim Book As New GemBox.Spreadsheet.ExcelFile
        Dim Dialog As New OpenFileDialog
        ' Open_Xls shows the dialog, which this handler answers. Close_Xls then runs on the same
        ' book and dialog, and the loaded book is returned.
        Ui.Run_Answering(Sub() Mod_GemBox.Open_Xls(Book, Dialog), Choose_File(Path, Filter_Index))
        Mod_GemBox.Close_Xls(Book, Dialog)
        Return Book
    End Function

    <Fact>
    Public Sub Export_DataGridView_Writes_Xlsx_That_Open_Xls_Reads_Back_With_Its_Sheets()
        Dim Path As String = IO.Path.Combine(Folder, "trechos.xlsx")
        ' In these tests filter 2 is used with .xlsx, 3 with .ods and 4 with .csv.
        Ui.Run_Answering(Sub() Mod_DataGrid.Export_DataGridView(Grid), Choose_File(Path, 2))
        ' The completion message is matched exactly as the exporter writes it.
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Expotação concluída!"))
        Dim Book As GemBox.Spreadsheet.ExcelFile = Open(Path, 2)
        Dim Sheets As New ComboBox
        Mod_GemBox.Charge_Xls_WorkSheets(Book, Sheets)
        Assert.Equal({"grid_trecho"}, Sheets.Items.Cast(Of String)().ToArray())
        With Book.Worksheets(0)
            ' Row 0 holds the friendly headers. In region order, row 1 is id 2 ("Trecho sul") and
            ' row 3 is id 1, whose length in column 3 is 1500.
            Assert.Equal("Descrição", CStr(.Cells(0, 1).Value))
            Assert.Equal("Trecho sul", CStr(.Cells(1, 1).Value))
            Assert.Equal(1500.0, CDbl(.Cells(3, 3).Value))
        End With
    End Sub

    <Fact>
    Public Sub Export_DataGridView_Writes_Ods_And_Csv()
        Dim Ods As String = IO.Path.Combine(Folder, "trechos.ods")
        Ui.Run_Answering(Sub() Mod_DataGrid.Export_DataGridView({Grid}), Choose_File(Ods, 3))
        ' Row 4 of the sheet is the fourth data row, id 4.
        Assert.Equal("Ramal leste", CStr(Open(Ods, 3).Worksheets("grid_trecho").Cells(4, 1).Value))
        Dim Csv As String = IO.Path.Combine(Folder, "trechos.csv")
        Ui.Run_Answering(Sub() Mod_DataGrid.Export_DataGridView(Grid), Choose_File(Csv, 4))
        Dim Lines() As String = IO.File.ReadAllLines(Csv)
        ' The file has a header line plus four data lines. Text fields are quoted and numbers are
        ' not.
        Assert.Equal(5, Lines.Length)
        Assert.StartsWith("""Código"",""Descrição"",""Região""", Lines(0))
        Assert.StartsWith("2,""Trecho sul"",""RU""", Lines(1))
    End Sub

    <Fact>
    Public Sub Export_Of_Several_Grids_Autofits_Every_Sheet()
        Dim Second As New DataGridView With {.Name = "Dwg_Grid_Trecho_Copia"}
        GridData.Form_With_Controls(Second)
        Ui.Run_Answering(Sub() Mod_DataGrid.Fill_DataGridView("SELECT `descricao` FROM `falcon`.`grid_trecho`", Second))
        Dim Path As String = IO.Path.Combine(Folder, "dois.xlsx")
        Ui.Run_Answering(Sub() Mod_DataGrid.Export_DataGridView({Grid, Second}), Choose_File(Path, 2))
        Using Stream As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
            Dim Book As New NPOI.XSSF.UserModel.XSSFWorkbook(Stream)
            Assert.Equal(2, Book.NumberOfSheets)
            ' NPOI widths are in 1/256 of a character, so this checks for columns wider than
            ' eleven characters, meaning both sheets were autofitted. The second sheet takes its
            ' name from the second grid.
            Assert.True(Book.GetSheet("grid_trecho").GetColumnWidth(1) > 11 * 256)
            Assert.True(Book.GetSheet("grid_trecho_copia").GetColumnWidth(0) > 11 * 256)
        End Using
    End Sub

    <Fact>
    Public Sub Export_Managerial_Physical_Custom_Merges_Each_Run_Of_Equal_Cells()
        Dim Path As String = IO.Path.Combine(Folder, "gerencial.xlsx")
        ' The 1x1 array names column index 2 (`sg_regiao`, column C) for merging. Each run of
        ' equal regions is merged: C2:C3 for the two RU rows and C4:C5 for the two UB rows.
        Dim Merge(0, 0) As Integer
        Merge(0, 0) = 2
        Ui.Run_Answering(Sub() Mod_DataGrid.Export_DataGridView_Managerial_Physical_Custom({Grid}, Merge), Choose_File(Path, 2))
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Expotação concluída!"))
        Using Stream As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
            Dim Sheet As NPOI.SS.UserModel.ISheet = New NPOI.XSSF.UserModel.XSSFWorkbook(Stream).GetSheet("grid_trecho")
            Dim Merged As List(Of String) = Enumerable.Range(0, Sheet.NumMergedRegions).Select(Function(I) Sheet.GetMergedRegion(I).FormatAsString()).ToList()
            Assert.Equal({"C2:C3", "C4:C5"}, Merged.OrderBy(Function(M) M).ToArray())
            ' Merging leaves the other cells intact: row 3 is id 1 and still holds the number
            ' 1500.
            Assert.Equal(1500.0, Sheet.GetRow(3).GetCell(3).NumericCellValue)
        End Using
    End Sub

End Class
