' Stand-in replacing the commercial GemBox.Spreadsheet component for this build.
' OpenDocument spreadsheets (.ods): a zip holding mimetype, META-INF/manifest.xml,
' styles.xml and content.xml, written and read here.
' The format wants the mimetype entry first and stored uncompressed; ZipArchive deflated it
' even at CompressionLevel.NoCompression (seen under Mono), so files are written with
' SharpZipLib, which NPOI brings along, and read with ZipArchive.

Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Imports ICSharpCode.SharpZipLib.Checksum
Imports ICSharpCode.SharpZipLib.Zip

Namespace GemBox.Spreadsheet

    ''' <summary>
    ''' Writes a workbook as an OpenDocument spreadsheet zip and reads such a zip back into
    ''' worksheets. Saving builds content.xml in two passes: a first walk over every used cell and
    ''' sized column fills a StylePlan with numbered ce, N and co style names, and the table pass
    ''' then asks for each cell's name again, which it gets back by the same key. Loading parses
    ''' content.xml and styles.xml, turns each automatic style into a ReadStyle, and fills new
    ''' worksheets row by row while expanding repeated rows and cells. Only bold weight, horizontal
    ''' and vertical alignment, simple numeric formats, two fixed date layouts and column widths are
    ''' written. Of these, only bold, alignment and column widths are read back.
    ''' </summary>
    Friend Module OdsFormat

        Private Const MimeType As String = "application/vnd.oasis.opendocument.spreadsheet"
        Private Const NsOffice As String = "urn:oasis:names:tc:opendocument:xmlns:office:1.0"
        Private Const NsStyle As String = "urn:oasis:names:tc:opendocument:xmlns:style:1.0"
        Private Const NsText As String = "urn:oasis:names:tc:opendocument:xmlns:text:1.0"
        Private Const NsTable As String = "urn:oasis:names:tc:opendocument:xmlns:table:1.0"
        Private Const NsFo As String = "urn:oasis:names:tc:opendocument:xmlns:xsl-fo-compatible:1.0"
        Private Const NsNumber As String = "urn:oasis:names:tc:opendocument:xmlns:datastyle:1.0"
        Private Const NsSvg As String = "urn:oasis:names:tc:opendocument:xmlns:svg-compatible:1.0"
        Private Const NsManifest As String = "urn:oasis:names:tc:opendocument:xmlns:manifest:1.0"

        ''' <summary>One character of the default font, in inches (7 pixels at 96 per inch).</summary>
        Private Const InchesPerCharacter As Double = 7.0 / 96.0

        ' ================= writing =================

        Friend Sub Save(book As ExcelFile, path As String)
            If book.Worksheets.Count = 0 Then Throw New InvalidOperationException("A workbook needs at least one worksheet to be saved.")
            Dim content As Byte() = ContentXml(book)
            Dim styles As Byte() = StylesXml(book)
            Using fs As New FileStream(path, FileMode.Create, FileAccess.Write)
                Using zip As New ZipOutputStream(fs)
                    zip.UseZip64 = UseZip64.Off
                    ' The mimetype comes first and uncompressed, so that a reader can tell the kind from the first bytes.
                    AddEntry(zip, "mimetype", Encoding.ASCII.GetBytes(MimeType), True)
                    AddEntry(zip, "META-INF/manifest.xml", ManifestXml(), False)
                    AddEntry(zip, "styles.xml", styles, False)
                    AddEntry(zip, "content.xml", content, False)
                    zip.Finish()
                End Using
            End Using
        End Sub

        Private Sub AddEntry(zip As ZipOutputStream, name As String, data As Byte(), stored As Boolean)
            Dim entry As New ZipEntry(name) With {.DateTime = Date.Now}
            If stored Then
                Dim crc As New Crc32()
                crc.Update(data)
                entry.CompressionMethod = CompressionMethod.Stored
                entry.Size = data.Length
                entry.CompressedSize = data.Length
                entry.Crc = crc.Value
            End If
            zip.PutNextEntry(entry)
            zip.Write(data, 0, data.Length)
            zip.CloseEntry()
        End Sub

        Private Function NewWriter(ms As MemoryStream) As XmlWriter
            Return XmlWriter.Create(ms, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
        End Function

        Private Function ManifestXml() As Byte()
            Using ms As New MemoryStream()
                Using w As XmlWriter = NewWriter(ms)
                    w.WriteStartElement("manifest", "manifest", NsManifest)
                    w.WriteAttributeString("manifest", "version", NsManifest, "1.2")
                    For Each entry As String() In {New String() {"/", MimeType}, New String() {"content.xml", "text/xml"}, New String() {"styles.xml", "text/xml"}}
                        w.WriteStartElement("manifest", "file-entry", NsManifest)
                        w.WriteAttributeString("manifest", "full-path", NsManifest, entry(0))
                        If entry(0) = "/" Then w.WriteAttributeString("manifest", "version", NsManifest, "1.2")
                        w.WriteAttributeString("manifest", "media-type", NsManifest, entry(1))
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                End Using
                Return ms.ToArray()
            End Using
        End Function

        Private Sub WriteRootNamespaces(w As XmlWriter)
            w.WriteAttributeString("xmlns", "office", Nothing, NsOffice)
            w.WriteAttributeString("xmlns", "style", Nothing, NsStyle)
            w.WriteAttributeString("xmlns", "text", Nothing, NsText)
            w.WriteAttributeString("xmlns", "table", Nothing, NsTable)
            w.WriteAttributeString("xmlns", "fo", Nothing, NsFo)
            w.WriteAttributeString("xmlns", "number", Nothing, NsNumber)
            w.WriteAttributeString("xmlns", "svg", Nothing, NsSvg)
            w.WriteAttributeString("office", "version", NsOffice, "1.2")
        End Sub

        Private Sub WriteFontFace(w As XmlWriter, book As ExcelFile)
            w.WriteStartElement("office", "font-face-decls", NsOffice)
            w.WriteStartElement("style", "font-face", NsStyle)
            w.WriteAttributeString("style", "name", NsStyle, book.DefaultFontName)
            w.WriteAttributeString("svg", "font-family", NsSvg, book.DefaultFontName)
            w.WriteEndElement()
            w.WriteEndElement()
        End Sub

        Private Function StylesXml(book As ExcelFile) As Byte()
            Using ms As New MemoryStream()
                Using w As XmlWriter = NewWriter(ms)
                    w.WriteStartElement("office", "document-styles", NsOffice)
                    WriteRootNamespaces(w)
                    WriteFontFace(w, book)
                    w.WriteStartElement("office", "styles", NsOffice)
                    w.WriteStartElement("style", "default-style", NsStyle)
                    w.WriteAttributeString("style", "family", NsStyle, "table-cell")
                    w.WriteStartElement("style", "text-properties", NsStyle)
                    w.WriteAttributeString("style", "font-name", NsStyle, book.DefaultFontName)
                    w.WriteAttributeString("fo", "font-size", NsFo, Points(book.DefaultFontSize / 20.0))
                    w.WriteEndElement()
                    w.WriteEndElement()
                    w.WriteStartElement("style", "style", NsStyle)
                    w.WriteAttributeString("style", "name", NsStyle, "Default")
                    w.WriteAttributeString("style", "family", NsStyle, "table-cell")
                    w.WriteEndElement()
                    w.WriteEndElement()
                    w.WriteEndElement()
                End Using
                Return ms.ToArray()
            End Using
        End Function

        Private Function Points(pt As Double) As String
            Return pt.ToString("0.##", CultureInfo.InvariantCulture) & "pt"
        End Function

        ''' <summary>Cell and column styles gathered before content.xml is written.</summary>
        Private NotInheritable Class StylePlan
            Public ReadOnly CellStyles As New Dictionary(Of String, String)      ' key -> ce name
            Public ReadOnly CellStyleOf As New Dictionary(Of String, ExcelCell)  ' ce name -> a cell with that look
            Public ReadOnly NumberStyles As New Dictionary(Of String, String)    ' format code -> N name
            Public ReadOnly ColumnStyles As New Dictionary(Of Integer, String)   ' width -> co name
        End Class

        Private Function DateKind(c As ExcelCell) As String
            If Not TypeOf c.Value Is Date OrElse c.Style.NumberFormat <> "" Then Return ""
            Return If(CDate(c.Value).TimeOfDay = TimeSpan.Zero, "d", "dt")
        End Function

        Private Function CellStyleName(plan As StylePlan, c As ExcelCell) As String
            If Not c.HasStyle AndAlso DateKind(c) = "" Then Return Nothing
            Dim key As String = c.Style.Key & ChrW(1) & DateKind(c)
            Dim name As String = Nothing
            If Not plan.CellStyles.TryGetValue(key, name) Then
                name = "ce" & (plan.CellStyles.Count + 1).ToString(CultureInfo.InvariantCulture)
                plan.CellStyles.Add(key, name)
                plan.CellStyleOf.Add(name, c)
                Dim fmt As String = c.Style.NumberFormat
                ' A number format becomes an ODF number style only when NumberPattern accepts it,
                ' meaning it uses just 0, #, "." and ",". Percent, currency, text and custom date
                ' codes are saved with no display format at all. GemBox.Spreadsheet translates
                ' such format codes into ODS number and date styles.
                If fmt <> "" AndAlso Not plan.NumberStyles.ContainsKey(fmt) AndAlso NumberPattern(fmt) IsNot Nothing Then
                    plan.NumberStyles.Add(fmt, "N" & (plan.NumberStyles.Count + 1).ToString(CultureInfo.InvariantCulture))
                End If
            End If
            Return name
        End Function

        Private Function ColumnStyleName(plan As StylePlan, width As Integer) As String
            Dim name As String = Nothing
            If Not plan.ColumnStyles.TryGetValue(width, name) Then
                name = "co" & (plan.ColumnStyles.Count + 1).ToString(CultureInfo.InvariantCulture)
                plan.ColumnStyles.Add(width, name)
            End If
            Return name
        End Function

        ''' <summary>
        ''' A plain numeric format code (digits placeholders 0 and #, a "." before the decimals and
        ''' "," for grouping) as (decimal places, minimum integer digits, grouping); Nothing for
        ''' any other code, which is then written without a display format.
        ''' </summary>
        Private Function NumberPattern(code As String) As Tuple(Of Integer, Integer, Boolean)
            Dim section As String = code.Split(";"c)(0)
            If section = "" OrElse section.Any(Function(ch) "0#.,".IndexOf(ch) < 0) Then Return Nothing
            Dim dot As Integer = section.IndexOf("."c)
            Dim whole As String = If(dot < 0, section, section.Substring(0, dot))
            Dim decimals As String = If(dot < 0, "", section.Substring(dot + 1))
            Return Tuple.Create(decimals.Count(Function(ch) ch = "0"c OrElse ch = "#"c),
                                whole.Count(Function(ch) ch = "0"c),
                                whole.Contains(","))
        End Function

        ''' <summary>The last row and column of a sheet that hold a used cell or a merged range; -1 when none.</summary>
        Private Sub Extent(ws As ExcelWorksheet, ByRef lastRow As Integer, ByRef lastColumn As Integer)
            lastRow = -1 : lastColumn = -1
            Dim used As CellRange = ws.GetUsedCellRange()
            If used IsNot Nothing Then
                lastRow = used.LastRowIndex
                lastColumn = used.LastColumnIndex
            End If
            For Each col As ExcelColumn In ws.ColumnStore.Values
                If col.Width > 0 Then lastColumn = Math.Max(lastColumn, col.Index)
            Next
        End Sub

        Private Function ContentXml(book As ExcelFile) As Byte()
            ' First pass: the styles the cells and columns need.
            Dim plan As New StylePlan()
            For Each ws As ExcelWorksheet In book.Worksheets
                For Each c As ExcelCell In ws.UsedCells()
                    CellStyleName(plan, c)
                Next
                For Each col As ExcelColumn In ws.ColumnStore.Values
                    If col.Width > 0 Then ColumnStyleName(plan, col.Width)
                Next
            Next
            ColumnStyleName(plan, ExcelColumn.DefaultWidth)

            Using ms As New MemoryStream()
                Using w As XmlWriter = NewWriter(ms)
                    w.WriteStartElement("office", "document-content", NsOffice)
                    WriteRootNamespaces(w)
                    WriteFontFace(w, book)
                    WriteAutomaticStyles(w, plan)
                    w.WriteStartElement("office", "body", NsOffice)
                    w.WriteStartElement("office", "spreadsheet", NsOffice)
                    For Each ws As ExcelWorksheet In book.Worksheets
                        WriteTable(w, ws, plan)
                    Next
                    w.WriteEndElement()
                    w.WriteEndElement()
                    w.WriteEndElement()
                End Using
                Return ms.ToArray()
            End Using
        End Function

        Private Sub WriteAutomaticStyles(w As XmlWriter, plan As StylePlan)
            w.WriteStartElement("office", "automatic-styles", NsOffice)

            For Each pair As KeyValuePair(Of Integer, String) In plan.ColumnStyles
                w.WriteStartElement("style", "style", NsStyle)
                w.WriteAttributeString("style", "name", NsStyle, pair.Value)
                w.WriteAttributeString("style", "family", NsStyle, "table-column")
                w.WriteStartElement("style", "table-column-properties", NsStyle)
                w.WriteAttributeString("fo", "break-before", NsFo, "auto")
                w.WriteAttributeString("style", "column-width", NsStyle, (pair.Key / 256.0 * InchesPerCharacter).ToString("0.####", CultureInfo.InvariantCulture) & "in")
                w.WriteEndElement()
                w.WriteEndElement()
            Next

            For Each pair As KeyValuePair(Of String, String) In plan.NumberStyles
                Dim p As Tuple(Of Integer, Integer, Boolean) = NumberPattern(pair.Key)
                w.WriteStartElement("number", "number-style", NsNumber)
                w.WriteAttributeString("style", "name", NsStyle, pair.Value)
                w.WriteStartElement("number", "number", NsNumber)
                w.WriteAttributeString("number", "decimal-places", NsNumber, p.Item1.ToString(CultureInfo.InvariantCulture))
                w.WriteAttributeString("number", "min-integer-digits", NsNumber, p.Item2.ToString(CultureInfo.InvariantCulture))
                If p.Item3 Then w.WriteAttributeString("number", "grouping", NsNumber, "true")
                w.WriteEndElement()
                w.WriteEndElement()
            Next

            ' Day/month/year, with the time when the value has one.
            For Each withTime As Boolean In {False, True}
                w.WriteStartElement("number", "date-style", NsNumber)
                w.WriteAttributeString("style", "name", NsStyle, If(withTime, "NDT", "ND"))
                WriteDatePart(w, "day", True) : WriteDateText(w, "/")
                WriteDatePart(w, "month", True) : WriteDateText(w, "/")
                WriteDatePart(w, "year", True)
                If withTime Then
                    WriteDateText(w, " ")
                    WriteDatePart(w, "hours", True) : WriteDateText(w, ":")
                    WriteDatePart(w, "minutes", True) : WriteDateText(w, ":")
                    WriteDatePart(w, "seconds", True)
                End If
                w.WriteEndElement()
            Next

            For Each pair As KeyValuePair(Of String, ExcelCell) In plan.CellStyleOf
                Dim s As CellStyle = pair.Value.Style
                w.WriteStartElement("style", "style", NsStyle)
                w.WriteAttributeString("style", "name", NsStyle, pair.Key)
                w.WriteAttributeString("style", "family", NsStyle, "table-cell")
                w.WriteAttributeString("style", "parent-style-name", NsStyle, "Default")
                Dim dk As String = DateKind(pair.Value)
                If dk <> "" Then
                    ' A date with no number format always gets the fixed day/month/year layout,
                    ' with the time added when it has one. The cell's own style plays no part in
                    ' that choice.
                    w.WriteAttributeString("style", "data-style-name", NsStyle, If(dk = "dt", "NDT", "ND"))
                ElseIf s.NumberFormat <> "" AndAlso plan.NumberStyles.ContainsKey(s.NumberFormat) Then
                    w.WriteAttributeString("style", "data-style-name", NsStyle, plan.NumberStyles(s.NumberFormat))
                End If
                w.WriteStartElement("style", "table-cell-properties", NsStyle)
                If s.HorizontalAlignment <> HorizontalAlignmentStyle.General Then w.WriteAttributeString("style", "text-align-source", NsStyle, "fix")
                w.WriteAttributeString("style", "vertical-align", NsStyle,
                                       If(s.VerticalAlignment = VerticalAlignmentStyle.Top, "top", If(s.VerticalAlignment = VerticalAlignmentStyle.Center, "middle", "bottom")))
                w.WriteEndElement()
                If s.HorizontalAlignment <> HorizontalAlignmentStyle.General Then
                    w.WriteStartElement("style", "paragraph-properties", NsStyle)
                    w.WriteAttributeString("fo", "text-align", NsFo,
                                           If(s.HorizontalAlignment = HorizontalAlignmentStyle.Left, "start", If(s.HorizontalAlignment = HorizontalAlignmentStyle.Center, "center", "end")))
                    w.WriteEndElement()
                End If
                ' Of the font, only bold weight is written. GemBox.Spreadsheet also saves a cell's
                ' font size, colour and italics, and its fill and borders, into ODS. This stub
                ' drops all of them.
                If s.Font.IsBold Then
                    w.WriteStartElement("style", "text-properties", NsStyle)
                    w.WriteAttributeString("fo", "font-weight", NsFo, "bold")
                    w.WriteEndElement()
                End If
                w.WriteEndElement()
            Next

            w.WriteEndElement()
        End Sub

        Private Sub WriteDatePart(w As XmlWriter, part As String, longForm As Boolean)
            w.WriteStartElement("number", part, NsNumber)
            If longForm Then w.WriteAttributeString("number", "style", NsNumber, "long")
            w.WriteEndElement()
        End Sub

        Private Sub WriteDateText(w As XmlWriter, text As String)
            w.WriteElementString("number", "text", NsNumber, text)
        End Sub

        Private Sub WriteTable(w As XmlWriter, ws As ExcelWorksheet, plan As StylePlan)
            Dim lastRow, lastColumn As Integer
            Extent(ws, lastRow, lastColumn)

            w.WriteStartElement("table", "table", NsTable)
            w.WriteAttributeString("table", "name", NsTable, ws.Name)

            ' A table needs at least one column and one row.
            For col As Integer = 0 To Math.Max(lastColumn, 0)
                Dim width As Integer = ExcelColumn.DefaultWidth
                Dim found As ExcelColumn = Nothing
                If ws.ColumnStore.TryGetValue(col, found) AndAlso found.Width > 0 Then width = found.Width
                w.WriteStartElement("table", "table-column", NsTable)
                w.WriteAttributeString("table", "style-name", NsTable, plan.ColumnStyles(width))
                w.WriteEndElement()
            Next

            Dim emptyRows As Integer = 0
            For rowIndex As Integer = 0 To Math.Max(lastRow, 0)
                Dim r As Integer = rowIndex
                Dim row As ExcelRow = Nothing
                ws.RowStore.TryGetValue(r, row)
                Dim rowHasCells As Boolean = (row IsNot Nothing AndAlso row.CellStore.Values.Any(Function(c) c.IsUsed)) _
                                             OrElse ws.MergedRanges.Any(Function(m) m.FirstRowIndex <= r AndAlso m.LastRowIndex >= r)
                If Not rowHasCells Then
                    emptyRows += 1
                    Continue For
                End If
                WriteEmptyRows(w, emptyRows)
                emptyRows = 0
                WriteRow(w, ws, r, row, lastColumn, plan)
            Next
            WriteEmptyRows(w, emptyRows)

            w.WriteEndElement()
        End Sub

        Private Sub WriteEmptyRows(w As XmlWriter, count As Integer)
            If count = 0 Then Return
            w.WriteStartElement("table", "table-row", NsTable)
            If count > 1 Then w.WriteAttributeString("table", "number-rows-repeated", NsTable, count.ToString(CultureInfo.InvariantCulture))
            w.WriteStartElement("table", "table-cell", NsTable)
            w.WriteEndElement()
            w.WriteEndElement()
        End Sub

        Private Sub WriteRow(w As XmlWriter, ws As ExcelWorksheet, r As Integer, row As ExcelRow, lastColumn As Integer, plan As StylePlan)
            w.WriteStartElement("table", "table-row", NsTable)
            Dim emptyCells As Integer = 0
            For columnIndex As Integer = 0 To lastColumn
                Dim col As Integer = columnIndex
                Dim c As ExcelCell = Nothing
                If row IsNot Nothing AndAlso row.CellStore.TryGetValue(col, c) AndAlso Not c.IsUsed Then c = Nothing
                Dim merge As CellRange = ws.MergedRanges.FirstOrDefault(Function(m) m.Contains(r, col))
                Dim covered As Boolean = merge IsNot Nothing AndAlso Not (merge.FirstRowIndex = r AndAlso merge.FirstColumnIndex = col)
                If c Is Nothing AndAlso merge Is Nothing Then
                    emptyCells += 1
                    Continue For
                End If
                WriteEmptyCells(w, emptyCells)
                emptyCells = 0

                w.WriteStartElement("table", If(covered, "covered-table-cell", "table-cell"), NsTable)
                If merge IsNot Nothing AndAlso Not covered Then
                    w.WriteAttributeString("table", "number-columns-spanned", NsTable, (merge.LastColumnIndex - merge.FirstColumnIndex + 1).ToString(CultureInfo.InvariantCulture))
                    w.WriteAttributeString("table", "number-rows-spanned", NsTable, (merge.LastRowIndex - merge.FirstRowIndex + 1).ToString(CultureInfo.InvariantCulture))
                End If
                If c IsNot Nothing Then
                    Dim styleName As String = CellStyleName(plan, c)
                    If styleName IsNot Nothing Then w.WriteAttributeString("table", "style-name", NsTable, styleName)
                    ' Only the cell's value goes out, and no table:formula attribute is ever
                    ' written. GemBox.Spreadsheet saves the formulas of cells that have them to
                    ' ODS.
                    WriteCellValue(w, c.Value)
                End If
                w.WriteEndElement()
            Next
            WriteEmptyCells(w, Math.Max(emptyCells, If(lastColumn < 0, 1, 0)))
            w.WriteEndElement()
        End Sub

        Private Sub WriteEmptyCells(w As XmlWriter, count As Integer)
            If count = 0 Then Return
            w.WriteStartElement("table", "table-cell", NsTable)
            If count > 1 Then w.WriteAttributeString("table", "number-columns-repeated", NsTable, count.ToString(CultureInfo.InvariantCulture))
            w.WriteEndElement()
        End Sub

        Private Sub WriteCellValue(w As XmlWriter, value As Object)
            If value Is Nothing Then Return
            Dim shown As String
            If TypeOf value Is Boolean Then
                w.WriteAttributeString("office", "value-type", NsOffice, "boolean")
                w.WriteAttributeString("office", "boolean-value", NsOffice, If(CBool(value), "true", "false"))
                shown = If(CBool(value), "TRUE", "FALSE")
            ElseIf TypeOf value Is Date Then
                Dim d As Date = CDate(value)
                w.WriteAttributeString("office", "value-type", NsOffice, "date")
                w.WriteAttributeString("office", "date-value", NsOffice,
                                       d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF"), CultureInfo.InvariantCulture))
                shown = d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "dd/MM/yyyy", "dd/MM/yyyy HH:mm:ss"), CultureInfo.InvariantCulture)
            ElseIf TypeOf value Is TimeSpan Then
                w.WriteAttributeString("office", "value-type", NsOffice, "time")
                w.WriteAttributeString("office", "time-value", NsOffice, XmlConvert.ToString(CType(value, TimeSpan)))
                shown = CType(value, TimeSpan).ToString()
            ElseIf IsNumber(value) Then
                Dim d As Double = Convert.ToDouble(value, CultureInfo.InvariantCulture)
                w.WriteAttributeString("office", "value-type", NsOffice, "float")
                w.WriteAttributeString("office", "value", NsOffice, d.ToString("R", CultureInfo.InvariantCulture))
                shown = d.ToString(CultureInfo.CurrentCulture)
            Else
                w.WriteAttributeString("office", "value-type", NsOffice, "string")
                shown = Convert.ToString(value, CultureInfo.CurrentCulture)
            End If
            For Each line As String In shown.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
                w.WriteStartElement("text", "p", NsText)
                WriteParagraphText(w, line)
                w.WriteEndElement()
            Next
        End Sub

        ''' <summary>Runs of spaces and tabs go as text:s and text:tab, since XML readers fold white space.</summary>
        Private Sub WriteParagraphText(w As XmlWriter, line As String)
            Dim i As Integer = 0
            Dim plain As New StringBuilder()
            Do While i < line.Length
                Dim ch As Char = line(i)
                If ch = ControlChars.Tab Then
                    If plain.Length > 0 Then w.WriteString(plain.ToString()) : plain.Clear()
                    w.WriteStartElement("text", "tab", NsText) : w.WriteEndElement()
                    i += 1
                ElseIf ch = " "c AndAlso (i = 0 OrElse i + 1 >= line.Length OrElse line(i + 1) = " "c) Then
                    ' Leading, trailing or repeated spaces.
                    Dim n As Integer = 0
                    Do While i < line.Length AndAlso line(i) = " "c
                        n += 1 : i += 1
                    Loop
                    If plain.Length > 0 Then w.WriteString(plain.ToString()) : plain.Clear()
                    w.WriteStartElement("text", "s", NsText)
                    If n > 1 Then w.WriteAttributeString("text", "c", NsText, n.ToString(CultureInfo.InvariantCulture))
                    w.WriteEndElement()
                ElseIf Char.IsHighSurrogate(ch) AndAlso i + 1 < line.Length AndAlso Char.IsLowSurrogate(line(i + 1)) Then
                    plain.Append(ch).Append(line(i + 1))
                    i += 2
                ElseIf Not XmlConvert.IsXmlChar(ch) OrElse ch = ControlChars.Cr Then
                    ' Characters XML cannot hold are left out.
                    i += 1
                Else
                    plain.Append(ch)
                    i += 1
                End If
            Loop
            If plain.Length > 0 Then w.WriteString(plain.ToString())
        End Sub

        ' ================= reading =================

        Private NotInheritable Class ReadStyle
            Public Bold As Boolean
            Public Horizontal As HorizontalAlignmentStyle = HorizontalAlignmentStyle.General
            Public Vertical As VerticalAlignmentStyle = VerticalAlignmentStyle.Bottom
            Public ColumnWidth As Integer   ' 1/256 character; 0 = none
        End Class

        Private Function XN(ns As String, local As String) As XName
            Return XName.Get(local, ns)
        End Function

        Friend Function Load(path As String, ByRef defaultFontName As String, ByRef defaultFontSize As Integer) As List(Of ExcelWorksheet)
            Dim content As XDocument
            Dim styles As XDocument = Nothing
            Using zip As ZipArchive = System.IO.Compression.ZipFile.OpenRead(path)
                Dim entry As ZipArchiveEntry = zip.GetEntry("content.xml")
                If entry Is Nothing Then Throw New InvalidDataException("'" & path & "' is not an OpenDocument spreadsheet: it has no content.xml.")
                Using s As Stream = entry.Open()
                    content = XDocument.Load(s, LoadOptions.PreserveWhitespace)
                End Using
                Dim stylesEntry As ZipArchiveEntry = zip.GetEntry("styles.xml")
                If stylesEntry IsNot Nothing Then
                    Using s As Stream = stylesEntry.Open()
                        styles = XDocument.Load(s)
                    End Using
                End If
            End Using

            If styles IsNot Nothing Then ReadDefaultFont(styles, defaultFontName, defaultFontSize)

            Dim styleMap As New Dictionary(Of String, ReadStyle)
            Dim automatic As XElement = content.Root.Element(XN(NsOffice, "automatic-styles"))
            If automatic IsNot Nothing Then
                For Each st As XElement In automatic.Elements(XN(NsStyle, "style"))
                    Dim name As String = CStr(st.Attribute(XN(NsStyle, "name")))
                    If name IsNot Nothing Then styleMap(name) = ParseStyle(st)
                Next
            End If

            Dim sheets As New List(Of ExcelWorksheet)
            Dim spreadsheet As XElement = content.Root.Element(XN(NsOffice, "body"))?.Element(XN(NsOffice, "spreadsheet"))
            If spreadsheet Is Nothing Then Throw New InvalidDataException("'" & path & "' holds no spreadsheet.")
            For Each tbl As XElement In spreadsheet.Elements(XN(NsTable, "table"))
                sheets.Add(ReadTable(tbl, styleMap))
            Next
            Return sheets
        End Function

        Private Sub ReadDefaultFont(styles As XDocument, ByRef fontName As String, ByRef fontSize As Integer)
            Dim office As XElement = styles.Root.Element(XN(NsOffice, "styles"))
            If office Is Nothing Then Return
            For Each d As XElement In office.Elements(XN(NsStyle, "default-style"))
                If CStr(d.Attribute(XN(NsStyle, "family"))) <> "table-cell" Then Continue For
                Dim tp As XElement = d.Element(XN(NsStyle, "text-properties"))
                If tp Is Nothing Then Return
                Dim name As String = CStr(tp.Attribute(XN(NsStyle, "font-name")))
                If Not String.IsNullOrEmpty(name) Then fontName = name
                Dim size As String = CStr(tp.Attribute(XN(NsFo, "font-size")))
                Dim pt As Double
                If size IsNot Nothing AndAlso size.EndsWith("pt") AndAlso
                   Double.TryParse(size.Substring(0, size.Length - 2), NumberStyles.Float, CultureInfo.InvariantCulture, pt) Then
                    fontSize = CInt(Math.Round(pt * 20))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Only bold, the two alignments and column width are taken from a style. Number formats,
        ''' font size, colour, italics, fills and borders in the file are ignored, so a cell loaded
        ''' here keeps no NumberFormat. GemBox.Spreadsheet reads these into the cell style.
        ''' </summary>
        Private Function ParseStyle(st As XElement) As ReadStyle
            Dim r As New ReadStyle()
            Dim tp As XElement = st.Element(XN(NsStyle, "text-properties"))
            If tp IsNot Nothing Then
                Dim weight As String = CStr(tp.Attribute(XN(NsFo, "font-weight")))
                Dim n As Integer
                r.Bold = weight = "bold" OrElse (Integer.TryParse(weight, n) AndAlso n >= ExcelFont.BoldWeight)
            End If
            Dim pp As XElement = st.Element(XN(NsStyle, "paragraph-properties"))
            If pp IsNot Nothing Then
                Select Case CStr(pp.Attribute(XN(NsFo, "text-align")))
                    Case "start", "left" : r.Horizontal = HorizontalAlignmentStyle.Left
                    Case "center" : r.Horizontal = HorizontalAlignmentStyle.Center
                    Case "end", "right" : r.Horizontal = HorizontalAlignmentStyle.Right
                End Select
            End If
            Dim cp As XElement = st.Element(XN(NsStyle, "table-cell-properties"))
            If cp IsNot Nothing Then
                Select Case CStr(cp.Attribute(XN(NsStyle, "vertical-align")))
                    Case "top" : r.Vertical = VerticalAlignmentStyle.Top
                    Case "middle" : r.Vertical = VerticalAlignmentStyle.Center
                End Select
            End If
            Dim colp As XElement = st.Element(XN(NsStyle, "table-column-properties"))
            If colp IsNot Nothing Then r.ColumnWidth = WidthFromLength(CStr(colp.Attribute(XN(NsStyle, "column-width"))))
            Return r
        End Function

        ''' <summary>An ODF length ("0.889in", "2.258cm", "64pt", "22.58mm") as 1/256 of a character.</summary>
        Private Function WidthFromLength(length As String) As Integer
            If String.IsNullOrEmpty(length) Then Return 0
            Dim units As New Dictionary(Of String, Double) From {{"in", 1.0}, {"cm", 1 / 2.54}, {"mm", 1 / 25.4}, {"pt", 1 / 72.0}, {"pc", 1 / 6.0}, {"px", 1 / 96.0}}
            For Each u As KeyValuePair(Of String, Double) In units
                Dim v As Double
                If length.EndsWith(u.Key) AndAlso Double.TryParse(length.Substring(0, length.Length - u.Key.Length), NumberStyles.Float, CultureInfo.InvariantCulture, v) Then
                    Return CInt(Math.Round(v * u.Value / InchesPerCharacter * 256))
                End If
            Next
            Return 0
        End Function

        Private Function IntAttr(e As XElement, ns As String, name As String, defaultValue As Integer) As Integer
            Dim a As XAttribute = e.Attribute(XN(ns, name))
            Dim n As Integer
            If a IsNot Nothing AndAlso Integer.TryParse(a.Value, NumberStyles.None, CultureInfo.InvariantCulture, n) AndAlso n > 0 Then Return n
            Return defaultValue
        End Function

        ''' <summary>
        ''' The table-row (or table-column) elements of a table, also those inside the header,
        ''' group and plain groupings of that kind (table-header-rows, table-row-group, table-rows).
        ''' </summary>
        Private Iterator Function TableItems(parent As XElement, kind As String) As IEnumerable(Of XElement)
            For Each e As XElement In parent.Elements()
                If e.Name = XN(NsTable, "table-" & kind) Then
                    Yield e
                ElseIf e.Name = XN(NsTable, "table-header-" & kind & "s") OrElse e.Name = XN(NsTable, "table-" & kind & "-group") OrElse e.Name = XN(NsTable, "table-" & kind & "s") Then
                    For Each inner As XElement In TableItems(e, kind)
                        Yield inner
                    Next
                End If
            Next
        End Function

        Private Function ReadTable(tbl As XElement, styleMap As Dictionary(Of String, ReadStyle)) As ExcelWorksheet
            Dim ws As New ExcelWorksheet(CStr(tbl.Attribute(XN(NsTable, "name"))))

            Dim r As Integer = 0
            ' Row heights are neither read here nor written when saving. Every loaded row has the
            ' default height, whatever the file says. GemBox.Spreadsheet keeps row heights in both
            ' directions.
            For Each rowElement As XElement In TableItems(tbl, "row")
                Dim rowRepeat As Integer = IntAttr(rowElement, NsTable, "number-rows-repeated", 1)
                Dim cells As List(Of XElement) = rowElement.Elements().Where(
                    Function(e) e.Name = XN(NsTable, "table-cell") OrElse e.Name = XN(NsTable, "covered-table-cell")).ToList()
                ' A repeated row is taken once for each repeat only when it holds values; blank repeats just move on.
                Dim copies As Integer = If(rowRepeat > 1 AndAlso Not cells.Any(AddressOf HasValue), 0, rowRepeat)
                For k As Integer = 0 To copies - 1
                    If r + k >= MaxRows Then Exit For
                    ReadRow(ws, r + k, cells, styleMap, k = 0)
                Next
                r += rowRepeat
                If r >= MaxRows Then Exit For
            Next

            ' Column widths, for the columns that hold cells.
            Dim lastColumn As Integer = ws.CalculateMaxUsedColumns() - 1
            Dim col As Integer = 0
            For Each colElement As XElement In TableItems(tbl, "column")
                If col > lastColumn Then Exit For
                Dim repeat As Integer = IntAttr(colElement, NsTable, "number-columns-repeated", 1)
                Dim st As ReadStyle = Nothing
                Dim styleName As String = CStr(colElement.Attribute(XN(NsTable, "style-name")))
                If styleName IsNot Nothing AndAlso styleMap.TryGetValue(styleName, st) AndAlso st.ColumnWidth > 0 Then
                    For k As Integer = col To Math.Min(col + repeat - 1, lastColumn)
                        ws.GetColumn(k).Width = st.ColumnWidth
                    Next
                End If
                col += repeat
            Next
            Return ws
        End Function

        Private Function HasValue(cell As XElement) As Boolean
            Return cell.Attribute(XN(NsOffice, "value-type")) IsNot Nothing OrElse cell.Elements(XN(NsText, "p")).Any()
        End Function

        Private Sub ReadRow(ws As ExcelWorksheet, r As Integer, cells As List(Of XElement), styleMap As Dictionary(Of String, ReadStyle), firstCopy As Boolean)
            Dim col As Integer = 0
            For Each cellElement As XElement In cells
                Dim repeat As Integer = IntAttr(cellElement, NsTable, "number-columns-repeated", 1)
                ' Only the stored value of the cell is taken, and any table:formula attribute is
                ' ignored. A formula cell therefore loads as its last cached result.
                ' GemBox.Spreadsheet loads the formula itself.
                Dim value As Object = CellValue(cellElement)
                Dim st As ReadStyle = Nothing
                Dim styleName As String = CStr(cellElement.Attribute(XN(NsTable, "style-name")))
                If styleName IsNot Nothing Then styleMap.TryGetValue(styleName, st)
                ' Repeated blank cells only move on; a styled blank cell is kept when it stands alone.
                Dim keep As Boolean = value IsNot Nothing OrElse (repeat = 1 AndAlso st IsNot Nothing AndAlso
                    (st.Bold OrElse st.Horizontal <> HorizontalAlignmentStyle.General OrElse st.Vertical <> VerticalAlignmentStyle.Bottom))
                If keep Then
                    For k As Integer = col To Math.Min(col + repeat, MaxColumns) - 1
                        Dim c As ExcelCell = ws.GetCell(r, k)
                        c.Value = value
                        If st IsNot Nothing Then
                            If st.Bold Then c.Style.Font.Weight = ExcelFont.BoldWeight
                            c.Style.HorizontalAlignment = st.Horizontal
                            c.Style.VerticalAlignment = st.Vertical
                        End If
                    Next
                End If
                If firstCopy AndAlso cellElement.Name = XN(NsTable, "table-cell") Then
                    Dim spanColumns As Integer = IntAttr(cellElement, NsTable, "number-columns-spanned", 1)
                    Dim spanRows As Integer = IntAttr(cellElement, NsTable, "number-rows-spanned", 1)
                    If (spanColumns > 1 OrElse spanRows > 1) AndAlso col + spanColumns <= MaxColumns AndAlso r + spanRows <= MaxRows Then
                        ws.MergedRanges.Add(New CellRange(ws, r, col, r + spanRows - 1, col + spanColumns - 1))
                    End If
                End If
                col += repeat
                If col >= MaxColumns Then Exit For
            Next
        End Sub

        Private Function CellValue(cell As XElement) As Object
            Dim kind As String = CStr(cell.Attribute(XN(NsOffice, "value-type")))
            Select Case kind
                Case "float", "percentage", "currency"
                    Dim d As Double
                    If Double.TryParse(CStr(cell.Attribute(XN(NsOffice, "value"))), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
                    Return Nothing
                Case "boolean"
                    Return CStr(cell.Attribute(XN(NsOffice, "boolean-value"))) = "true"
                Case "date"
                    Dim text As String = CStr(cell.Attribute(XN(NsOffice, "date-value")))
                    Dim d As Date
                    If Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, d) Then Return d
                    Return Nothing
                Case "time"
                    Try
                        Return XmlConvert.ToTimeSpan(CStr(cell.Attribute(XN(NsOffice, "time-value"))))
                    Catch ex As FormatException
                        Return Nothing
                    End Try
                Case Else
                    Dim paragraphs As List(Of XElement) = cell.Elements(XN(NsText, "p")).ToList()
                    If kind Is Nothing AndAlso paragraphs.Count = 0 Then Return Nothing
                    Dim stringValue As String = CStr(cell.Attribute(XN(NsOffice, "string-value")))
                    If stringValue IsNot Nothing Then Return stringValue
                    Return String.Join(vbLf, paragraphs.Select(AddressOf ParagraphText))
            End Select
        End Function

        ''' <summary>The text of a paragraph, with text:s, text:tab and text:line-break spelled out and spans, links and the like read through.</summary>
        Private Function ParagraphText(p As XElement) As String
            Dim sb As New StringBuilder()
            For Each node As XNode In p.Nodes()
                If TypeOf node Is XText Then
                    sb.Append(CType(node, XText).Value)
                ElseIf TypeOf node Is XElement Then
                    Dim e As XElement = CType(node, XElement)
                    If e.Name = XN(NsText, "s") Then
                        sb.Append(" "c, IntAttr(e, NsText, "c", 1))
                    ElseIf e.Name = XN(NsText, "tab") Then
                        sb.Append(ControlChars.Tab)
                    ElseIf e.Name = XN(NsText, "line-break") Then
                        sb.Append(ControlChars.Lf)
                    ElseIf e.Name.NamespaceName = NsText AndAlso e.Name.LocalName <> "note" Then
                        sb.Append(ParagraphText(e))
                    End If
                End If
            Next
            Return sb.ToString()
        End Function

    End Module

End Namespace
