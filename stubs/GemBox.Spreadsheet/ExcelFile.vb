' Stand-in replacing the commercial GemBox.Spreadsheet component for this build.
' A workbook: its worksheets, its default font, and loading and saving in xls, xlsx, ods and csv.

Namespace GemBox.Spreadsheet

    Public NotInheritable Class ExcelFile

        Private _defaultFontName As String = "Calibri"
        Private _defaultFontSize As Integer = 11 * 20

        Public Sub New()
            Worksheets = New ExcelWorksheetCollection()
        End Sub

        Public ReadOnly Property Worksheets As ExcelWorksheetCollection

        ''' <summary>Font of every cell, written into the saved file.</summary>
        Public Property DefaultFontName As String
            Get
                Return _defaultFontName
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then Throw New ArgumentException("A font name cannot be empty.", NameOf(DefaultFontName))
                _defaultFontName = value
            End Set
        End Property

        ''' <summary>Font size of every cell, in twentieths of a point (11 pt is 220).</summary>
        Public Property DefaultFontSize As Integer
            Get
                Return _defaultFontSize
            End Get
            Set(value As Integer)
                If value < 20 OrElse value > 409 * 20 Then Throw New ArgumentOutOfRangeException(NameOf(DefaultFontSize), "The size goes from 1 to 409 points, given in twentieths of a point.")
                _defaultFontSize = value
            End Set
        End Property

        ' ---- loading: the file's sheets take the place of the workbook's ----

        Public Sub LoadXls(fileName As String, Optional options As XlsOptions = XlsOptions.None)
            Dim name As String = _defaultFontName, size As Integer = _defaultFontSize
            Dim sheets As List(Of ExcelWorksheet) = NpoiFormat.Load(fileName, False, name, size)
            Replace(sheets, name, size)
        End Sub

        Public Sub LoadXlsx(fileName As String, Optional options As XlsxOptions = XlsxOptions.None)
            Dim name As String = _defaultFontName, size As Integer = _defaultFontSize
            Dim sheets As List(Of ExcelWorksheet) = NpoiFormat.Load(fileName, True, name, size)
            Replace(sheets, name, size)
        End Sub

        Public Sub LoadOds(fileName As String, Optional options As OdsOptions = OdsOptions.None)
            Dim name As String = _defaultFontName, size As Integer = _defaultFontSize
            Dim sheets As List(Of ExcelWorksheet) = OdsFormat.Load(fileName, name, size)
            Replace(sheets, name, size)
        End Sub

        ''' <summary>One sheet, named after the file, from a CSV file with the given separator.</summary>
        Public Sub LoadCsv(fileName As String, csvType As CsvType)
            Replace(New List(Of ExcelWorksheet) From {CsvFormat.Load(fileName, csvType)}, _defaultFontName, _defaultFontSize)
        End Sub

        ''' <summary>
        ''' Ends the keeping of an XLSX file's source after a load. The loads here read the whole
        ''' file into the workbook and close it at once, so there is nothing left open to release.
        ''' </summary>
        Public Sub ClosePreservedXlsx()
        End Sub

        ' ---- saving ----

        Public Sub SaveXls(fileName As String)
            NpoiFormat.Save(Me, fileName, False)
        End Sub

        Public Sub SaveXlsx(fileName As String)
            NpoiFormat.Save(Me, fileName, True)
        End Sub

        Public Sub SaveOds(fileName As String)
            OdsFormat.Save(Me, fileName)
        End Sub

        ''' <summary>CSV holds one sheet: the workbook's first worksheet is written.</summary>
        Public Sub SaveCsv(fileName As String, csvType As CsvType)
            If Worksheets.Count = 0 Then Throw New InvalidOperationException("A workbook needs at least one worksheet to be saved.")
            CsvFormat.Save(Worksheets(0), fileName, csvType)
        End Sub

        Private Sub Replace(sheets As List(Of ExcelWorksheet), fontName As String, fontSize As Integer)
            Worksheets.ReplaceAll(sheets)
            If Not String.IsNullOrWhiteSpace(fontName) Then _defaultFontName = fontName
            If fontSize >= 20 AndAlso fontSize <= 409 * 20 Then _defaultFontSize = fontSize
        End Sub

    End Class

    Public NotInheritable Class ExcelWorksheetCollection
        Implements IEnumerable(Of ExcelWorksheet)

        Private ReadOnly _sheets As New List(Of ExcelWorksheet)

        Friend Sub New()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _sheets.Count
            End Get
        End Property

        ''' <summary>
        ''' Adds an empty worksheet at the end. Names are unique, ignoring case; xls and xlsx files
        ''' take only names of up to 31 characters without : \ / ? * [ ], which saving checks.
        ''' </summary>
        Public Function Add(worksheetName As String) As ExcelWorksheet
            If Find(worksheetName) IsNot Nothing Then
                Throw New ArgumentException("The workbook already has a worksheet named '" & worksheetName & "'.", NameOf(worksheetName))
            End If
            Dim ws As New ExcelWorksheet(worksheetName)
            _sheets.Add(ws)
            Return ws
        End Function

        ''' <summary>The worksheet with that name, ignoring case.</summary>
        Default Public ReadOnly Property Item(worksheetName As String) As ExcelWorksheet
            Get
                Dim ws As ExcelWorksheet = Find(worksheetName)
                If ws Is Nothing Then Throw New ArgumentException("The workbook has no worksheet named '" & worksheetName & "'.", NameOf(worksheetName))
                Return ws
            End Get
        End Property

        ''' <summary>The worksheet at that position, from 0.</summary>
        Default Public ReadOnly Property Item(index As Integer) As ExcelWorksheet
            Get
                Return _sheets(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ExcelWorksheet) Implements IEnumerable(Of ExcelWorksheet).GetEnumerator
            Return _sheets.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Private Function Find(worksheetName As String) As ExcelWorksheet
            If worksheetName Is Nothing Then Return Nothing
            Return _sheets.FirstOrDefault(Function(s) String.Equals(s.Name, worksheetName, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Sub ReplaceAll(sheets As IEnumerable(Of ExcelWorksheet))
            _sheets.Clear()
            _sheets.AddRange(sheets)
        End Sub

    End Class

End Namespace
