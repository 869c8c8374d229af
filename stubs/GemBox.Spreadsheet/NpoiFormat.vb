' Stand-in replacing the commercial GemBox.Spreadsheet component for this build.
' xls (HSSF) and xlsx (XSSF) files, written and read through NPOI.

Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Namespace GemBox.Spreadsheet

    Friend Module NpoiFormat

        ' Built-in Excel formats: short date, and short date with time.
        Private Const BuiltInDate As Short = 14
        Private Const BuiltInDateTime As Short = 22

        Friend Sub Save(book As ExcelFile, path As String, xlsx As Boolean)
            Dim wb As IWorkbook = If(xlsx, CType(New XSSFWorkbook(), IWorkbook), New HSSFWorkbook())
            Try
                If book.Worksheets.Count = 0 Then Throw New InvalidOperationException("A workbook needs at least one worksheet to be saved.")
                For Each ws As ExcelWorksheet In book.Worksheets
                    CheckSheetName(ws.Name)
                Next

                Dim baseFont As IFont = wb.GetFontAt(0)
                baseFont.FontName = book.DefaultFontName
                baseFont.FontHeight = book.DefaultFontSize
                Dim boldFont As IFont = Nothing
                Dim styles As New Dictionary(Of String, ICellStyle)

                For Each ws As ExcelWorksheet In book.Worksheets
                    Dim sheet As ISheet = wb.CreateSheet(ws.Name)
                    For Each row As ExcelRow In ws.RowStore.Values
                        Dim fileRow As IRow = Nothing
                        For Each c As ExcelCell In row.CellStore.Values
                            If Not c.IsUsed Then Continue For
                            If fileRow Is Nothing Then fileRow = sheet.CreateRow(row.Index)
                            Dim fileCell As ICell = fileRow.CreateCell(c.ColumnIndex)
                            ' Only the value and a few style settings are written. This stub's
                            ' cells carry no formulas, comments or hyperlinks, which GemBox writes
                            ' to xls and xlsx files.
                            WriteValue(fileCell, c.Value)
                            Dim isDate As Boolean = TypeOf c.Value Is Date
                            If c.HasStyle OrElse isDate Then
                                fileCell.CellStyle = GetStyle(wb, c, isDate, styles, boldFont, book)
                            End If
                        Next
                    Next
                    ' Column widths and merged regions are the only sheet settings saved. Row
                    ' heights, frozen panes and print settings, which GemBox supports, do not
                    ' exist in this stub.
                    For Each col As ExcelColumn In ws.ColumnStore.Values
                        If col.Width > 0 Then sheet.SetColumnWidth(col.Index, col.Width)
                    Next
                    For Each m As CellRange In ws.MergedRanges
                        sheet.AddMergedRegion(New CellRangeAddress(m.FirstRowIndex, m.LastRowIndex, m.FirstColumnIndex, m.LastColumnIndex))
                    Next
                Next

                Using fs As New FileStream(path, FileMode.Create, FileAccess.Write)
                    wb.Write(fs)
                End Using
            Finally
                wb.Close()
            End Try
        End Sub

        Private Sub WriteValue(fileCell As ICell, value As Object)
            If value Is Nothing Then Return
            If TypeOf value Is String Then
                fileCell.SetCellValue(CStr(value))
            ElseIf TypeOf value Is Boolean Then
                fileCell.SetCellValue(CBool(value))
            ElseIf TypeOf value Is Date Then
                fileCell.SetCellValue(CDate(value))
            ElseIf TypeOf value Is TimeSpan Then
                fileCell.SetCellValue(CType(value, TimeSpan).TotalDays)
            ElseIf IsNumber(value) Then
                fileCell.SetCellValue(Convert.ToDouble(value, Globalization.CultureInfo.InvariantCulture))
            Else
                fileCell.SetCellValue(Convert.ToString(value, Globalization.CultureInfo.CurrentCulture))
            End If
        End Sub

        ''' <summary>One file style per distinct look, as the formats allow only a few thousand.</summary>
        Private Function GetStyle(wb As IWorkbook, c As ExcelCell, isDate As Boolean,
                                  styles As Dictionary(Of String, ICellStyle),
                                  ByRef boldFont As IFont, book As ExcelFile) As ICellStyle
            Dim s As CellStyle = c.Style
            Dim useDateFormat As Boolean = isDate AndAlso s.NumberFormat = ""
            Dim withTime As Boolean = useDateFormat AndAlso CDate(c.Value).TimeOfDay <> TimeSpan.Zero
            Dim key As String = s.Key & ChrW(1) & If(useDateFormat, If(withTime, "dt", "d"), "")
            Dim found As ICellStyle = Nothing
            If styles.TryGetValue(key, found) Then Return found

            Dim st As ICellStyle = wb.CreateCellStyle()
            If s.Font.IsBold Then
                If boldFont Is Nothing Then
                    boldFont = wb.CreateFont()
                    boldFont.FontName = book.DefaultFontName
                    boldFont.FontHeight = book.DefaultFontSize
                    boldFont.IsBold = True
                End If
                st.SetFont(boldFont)
            End If
            If useDateFormat Then
                st.DataFormat = If(withTime, BuiltInDateTime, BuiltInDate)
            ElseIf s.NumberFormat <> "" Then
                st.DataFormat = wb.CreateDataFormat().GetFormat(s.NumberFormat)
            End If
            Select Case s.HorizontalAlignment
                Case HorizontalAlignmentStyle.Left : st.Alignment = HorizontalAlignment.Left
                Case HorizontalAlignmentStyle.Center : st.Alignment = HorizontalAlignment.Center
                Case HorizontalAlignmentStyle.Right : st.Alignment = HorizontalAlignment.Right
                Case Else : st.Alignment = HorizontalAlignment.General
            End Select
            Select Case s.VerticalAlignment
                Case VerticalAlignmentStyle.Top : st.VerticalAlignment = VerticalAlignment.Top
                Case VerticalAlignmentStyle.Center : st.VerticalAlignment = VerticalAlignment.Center
                Case Else : st.VerticalAlignment = VerticalAlignment.Bottom
            End Select
            styles.Add(key, st)
            Return st
        End Function

        Friend Function Load(path As String, xlsx As Boolean, ByRef defaultFontName As String, ByRef defaultFontSize As Integer) As List(Of ExcelWorksheet)
            Dim sheets As New List(Of ExcelWorksheet)
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim wb As IWorkbook = If(xlsx, CType(New XSSFWorkbook(fs), IWorkbook), New HSSFWorkbook(fs))
                Try
                    Dim baseFont As IFont = wb.GetFontAt(0)
                    defaultFontName = baseFont.FontName
                    defaultFontSize = CInt(baseFont.FontHeight)
                    For i As Integer = 0 To wb.NumberOfSheets - 1
                        Dim sheet As ISheet = wb.GetSheetAt(i)
                        Dim ws As New ExcelWorksheet(sheet.SheetName)
                        Dim lastColumn As Integer = -1
                        For r As Integer = sheet.FirstRowNum To sheet.LastRowNum
                            Dim fileRow As IRow = sheet.GetRow(r)
                            If fileRow Is Nothing Then Continue For
                            For Each fileCell As ICell In fileRow.Cells
                                Dim c As ExcelCell = ws.GetCell(fileCell.RowIndex, fileCell.ColumnIndex)
                                c.Value = ReadValue(fileCell)
                                ReadStyle(wb, fileCell, c)
                                lastColumn = Math.Max(lastColumn, fileCell.ColumnIndex)
                            Next
                        Next
                        For col As Integer = 0 To lastColumn
                            Dim w As Integer = sheet.GetColumnWidth(col)
                            If w <> sheet.DefaultColumnWidth * 256 Then ws.GetColumn(col).Width = w
                        Next
                        For m As Integer = 0 To sheet.NumMergedRegions - 1
                            Dim a As CellRangeAddress = sheet.GetMergedRegion(m)
                            ws.MergedRanges.Add(New CellRange(ws, a.FirstRow, a.FirstColumn, a.LastRow, a.LastColumn))
                        Next
                        sheets.Add(ws)
                    Next
                Finally
                    wb.Close()
                End Try
            End Using
            Return sheets
        End Function

        Private Function ReadValue(fileCell As ICell) As Object
            Dim kind As CellType = fileCell.CellType
            ' A formula cell becomes its cached result and the formula is lost. GemBox keeps the
            ' formula in ExcelCell.Formula.
            If kind = CellType.Formula Then kind = fileCell.CachedFormulaResultType
            Select Case kind
                Case CellType.String
                    Return fileCell.StringCellValue
                Case CellType.Boolean
                    Return fileCell.BooleanCellValue
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(fileCell) Then
                        Return DateUtil.GetJavaDate(fileCell.NumericCellValue, fileCell.Sheet.Workbook.IsDate1904())
                    End If
                    Return fileCell.NumericCellValue
                Case Else
                    Return Nothing
            End Select
        End Function

        Private Sub ReadStyle(wb As IWorkbook, fileCell As ICell, c As ExcelCell)
            Dim st As ICellStyle = fileCell.CellStyle
            If st Is Nothing Then Return
            ' Only the bold flag is read back, as weight 700. The font's name, size, italic and
            ' colour are dropped, whereas GemBox keeps each cell's font.
            If st.GetFont(wb).IsBold Then c.Style.Font.Weight = ExcelFont.BoldWeight
            Dim format As String = st.GetDataFormatString()
            ' A date cell loses its number format here, so a saved file writes it with built-in
            ' format 14 or 22 instead of the file's own date format. GemBox keeps the format that
            ' was loaded.
            If Not String.IsNullOrEmpty(format) AndAlso format <> "General" AndAlso Not TypeOf c.Value Is Date Then
                c.Style.NumberFormat = format
            End If
            Select Case st.Alignment
                Case HorizontalAlignment.Left : c.Style.HorizontalAlignment = HorizontalAlignmentStyle.Left
                Case HorizontalAlignment.Center : c.Style.HorizontalAlignment = HorizontalAlignmentStyle.Center
                Case HorizontalAlignment.Right : c.Style.HorizontalAlignment = HorizontalAlignmentStyle.Right
            End Select
            Select Case st.VerticalAlignment
                Case VerticalAlignment.Top : c.Style.VerticalAlignment = VerticalAlignmentStyle.Top
                Case VerticalAlignment.Center : c.Style.VerticalAlignment = VerticalAlignmentStyle.Center
            End Select
        End Sub

    End Module

End Namespace
