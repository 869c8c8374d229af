' Stand-in replacing the commercial GemBox.Spreadsheet component for this build.
' CSV files (one sheet), written and read here.
'
' Text is always quoted, so a text such as "0012" comes back as text; numbers are written
' with the invariant culture ("1234.5"), dates as yyyy-MM-dd[ HH:mm:ss] and logical values
' as TRUE/FALSE, all unquoted, and are read back as those kinds. UTF-8 with a byte order mark.

Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace GemBox.Spreadsheet

    Friend Module CsvFormat

        Private Function Separator(csvType As CsvType) As Char
            Select Case csvType
                Case CsvType.CommaDelimited : Return ","c
                Case CsvType.SemicolonDelimited : Return ";"c
                Case CsvType.TabDelimited : Return ControlChars.Tab
                Case Else : Throw New ArgumentOutOfRangeException(NameOf(csvType), "Unknown CSV type " & CInt(csvType).ToString() & ".")
            End Select
        End Function

        Friend Sub Save(ws As ExcelWorksheet, path As String, csvType As CsvType)
            Dim sep As Char = Separator(csvType)
            Dim used As CellRange = ws.GetUsedCellRange()
            Using w As New StreamWriter(path, False, New UTF8Encoding(True))
                w.NewLine = ControlChars.CrLf
                If used Is Nothing Then Return
                ' Rows and columns count from A1, so blank leading rows and columns stay in place.
                For r As Integer = 0 To used.LastRowIndex
                    Dim fields As New List(Of String)
                    Dim row As ExcelRow = Nothing
                    ws.RowStore.TryGetValue(r, row)
                    For c As Integer = 0 To used.LastColumnIndex
                        Dim cell As ExcelCell = Nothing
                        If row IsNot Nothing AndAlso row.CellStore.TryGetValue(c, cell) Then
                            fields.Add(FieldText(cell.Value, sep))
                        Else
                            fields.Add("")
                        End If
                    Next
                    w.WriteLine(String.Join(sep, fields))
                Next
            End Using
        End Sub

        Private Function FieldText(value As Object, sep As Char) As String
            If value Is Nothing Then Return ""
            If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
            If TypeOf value Is Date Then
                Dim d As Date = CDate(value)
                Return d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture)
            End If
            If IsNumber(value) Then
                Dim text As String = Convert.ToString(value, CultureInfo.InvariantCulture)
                ' A separator inside a number (none of the three can be there) would still be quoted.
                If text.IndexOf(sep) < 0 Then Return text
                Return Quote(text)
            End If
            Return Quote(Convert.ToString(value, CultureInfo.CurrentCulture))
        End Function

        Private Function Quote(text As String) As String
            Return """" & text.Replace("""", """""") & """"
        End Function

        Friend Function Load(path As String, csvType As CsvType) As ExcelWorksheet
            Dim sep As Char = Separator(csvType)
            Dim name As String = IO.Path.GetFileNameWithoutExtension(path)
            For Each bad As Char In ":\/?*[]"
                name = name.Replace(bad, "_"c)
            Next
            name = name.Trim("'"c)
            If name.Length > 31 Then name = name.Substring(0, 31)
            If name = "" Then name = "Sheet1"
            Dim ws As New ExcelWorksheet(name)

            Dim text As String
            Using rd As New StreamReader(path, Encoding.UTF8, True)
                text = rd.ReadToEnd()
            End Using

            Dim row As Integer = 0, col As Integer = 0, i As Integer = 0
            Do While i < text.Length
                ' One field.
                Dim quoted As Boolean = False
                Dim sb As New StringBuilder()
                If text(i) = """"c Then
                    quoted = True
                    i += 1
                    Do
                        If i >= text.Length Then Throw New InvalidDataException("A quoted CSV field is not closed.")
                        If text(i) = """"c Then
                            If i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                                sb.Append(""""c) : i += 2
                            Else
                                i += 1 : Exit Do
                            End If
                        Else
                            sb.Append(text(i)) : i += 1
                        End If
                    Loop
                    ' Anything after the closing quote up to the separator belongs to the field too.
                    Do While i < text.Length AndAlso text(i) <> sep AndAlso text(i) <> ControlChars.Cr AndAlso text(i) <> ControlChars.Lf
                        sb.Append(text(i)) : i += 1
                    Loop
                Else
                    Do While i < text.Length AndAlso text(i) <> sep AndAlso text(i) <> ControlChars.Cr AndAlso text(i) <> ControlChars.Lf
                        sb.Append(text(i)) : i += 1
                    Loop
                End If

                Dim value As Object = If(quoted, sb.ToString(), FieldValue(sb.ToString()))
                If value IsNot Nothing Then ws.GetCell(row, col).Value = value

                ' What ends the field.
                If i >= text.Length Then Exit Do
                If text(i) = sep Then
                    col += 1 : i += 1
                    If i = text.Length Then Exit Do
                Else
                    If text(i) = ControlChars.Cr AndAlso i + 1 < text.Length AndAlso text(i + 1) = ControlChars.Lf Then i += 1
                    i += 1
                    row += 1 : col = 0
                End If
            Loop
            Return ws
        End Function

        ''' <summary>An unquoted field: empty, a number, TRUE/FALSE, an ISO date, else text.</summary>
        Private Function FieldValue(field As String) As Object
            If field = "" Then Return Nothing
            Dim d As Double
            If Double.TryParse(field, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            If String.Equals(field, "TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
            If String.Equals(field, "FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
            Dim dt As Date
            If Date.TryParseExact(field, {"yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then Return dt
            Return field
        End Function

    End Module

End Namespace
