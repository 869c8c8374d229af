' Stand-in replacing the commercial GemBox.Spreadsheet component for this build.
' A worksheet with its rows, columns and merged ranges.

Namespace GemBox.Spreadsheet

    Public NotInheritable Class ExcelWorksheet

        Private ReadOnly _rowStore As New SortedDictionary(Of Integer, ExcelRow)
        Private ReadOnly _columnStore As New SortedDictionary(Of Integer, ExcelColumn)
        Private ReadOnly _merged As New List(Of CellRange)

        Friend Sub New(name As String)
            If String.IsNullOrEmpty(name) Then Throw New ArgumentException("A worksheet name cannot be empty.", NameOf(name))
            Me.Name = name
            Rows = New ExcelRowCollection(Me)
            Columns = New ExcelColumnCollection(Me)
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property Rows As ExcelRowCollection

        Public ReadOnly Property Columns As ExcelColumnCollection

        ''' <summary>Every cell of the sheet; Cells(row, column) counts from 0.</summary>
        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(Me, 0, 0, MaxRows - 1, MaxColumns - 1)
            End Get
        End Property

        ''' <summary>How many columns, counted from column A, reach the last used cell of the sheet.</summary>
        Public Function CalculateMaxUsedColumns() As Integer
            Dim last As Integer = -1
            For Each c As ExcelCell In UsedCells()
                If c.ColumnIndex > last Then last = c.ColumnIndex
            Next
            Return last + 1
        End Function

        ''' <summary>The smallest range that holds every used cell; Nothing when no cell is used.</summary>
        Public Function GetUsedCellRange() As CellRange
            Dim r1 As Integer = Integer.MaxValue, c1 As Integer = Integer.MaxValue, r2 As Integer = -1, c2 As Integer = -1
            For Each c As ExcelCell In UsedCells()
                r1 = Math.Min(r1, c.Row.Index) : r2 = Math.Max(r2, c.Row.Index)
                c1 = Math.Min(c1, c.ColumnIndex) : c2 = Math.Max(c2, c.ColumnIndex)
            Next
            For Each m As CellRange In _merged
                r1 = Math.Min(r1, m.FirstRowIndex) : r2 = Math.Max(r2, m.LastRowIndex)
                c1 = Math.Min(c1, m.FirstColumnIndex) : c2 = Math.Max(c2, m.LastColumnIndex)
            Next
            If r2 < 0 Then Return Nothing
            Return New CellRange(Me, r1, c1, r2, c2)
        End Function

        ' ---- inside the component ----

        Friend ReadOnly Property RowStore As SortedDictionary(Of Integer, ExcelRow)
            Get
                Return _rowStore
            End Get
        End Property

        Friend ReadOnly Property ColumnStore As SortedDictionary(Of Integer, ExcelColumn)
            Get
                Return _columnStore
            End Get
        End Property

        Friend ReadOnly Property MergedRanges As List(Of CellRange)
            Get
                Return _merged
            End Get
        End Property

        Friend Function GetRow(rowIndex As Integer) As ExcelRow
            Return Get_Or_Add(_rowStore, rowIndex, MaxRows, Function() New ExcelRow(Me, rowIndex))
        End Function

        Friend Function GetColumn(columnIndex As Integer) As ExcelColumn
            Return Get_Or_Add(_columnStore, columnIndex, MaxColumns, Function() New ExcelColumn(Me, columnIndex))
        End Function

        Friend Function GetCell(rowIndex As Integer, columnIndex As Integer) As ExcelCell
            Return GetRow(rowIndex).GetCell(columnIndex)
        End Function

        ''' <summary>Used cells, row by row, left to right.</summary>
        Friend Iterator Function UsedCells() As IEnumerable(Of ExcelCell)
            For Each row As ExcelRow In _rowStore.Values
                For Each c As ExcelCell In row.CellStore.Values
                    If c.IsUsed Then Yield c
                Next
            Next
        End Function

    End Class

    Public NotInheritable Class ExcelRow

        Private ReadOnly _cells As New SortedDictionary(Of Integer, ExcelCell)

        Friend Sub New(sheet As ExcelWorksheet, index As Integer)
            Me.Worksheet = sheet
            Me.Index = index
        End Sub

        Friend ReadOnly Property Worksheet As ExcelWorksheet

        ''' <summary>Row number counted from 0.</summary>
        Public ReadOnly Property Index As Integer

        ''' <summary>The row's cells; Cells(column) counts from 0.</summary>
        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(Worksheet, Index, 0, Index, MaxColumns - 1)
            End Get
        End Property

        ''' <summary>The cells of this row that exist, left to right.</summary>
        Public ReadOnly Property AllocatedCells As IEnumerable(Of ExcelCell)
            Get
                Return _cells.Values.ToList()
            End Get
        End Property

        Friend ReadOnly Property CellStore As SortedDictionary(Of Integer, ExcelCell)
            Get
                Return _cells
            End Get
        End Property

        Friend Function GetCell(columnIndex As Integer) As ExcelCell
            Return Get_Or_Add(_cells, columnIndex, MaxColumns, Function() New ExcelCell(Me, columnIndex))
        End Function

    End Class

    Public NotInheritable Class ExcelColumn

        ''' <summary>Width of a column nobody sized, in 1/256 of a character.</summary>
        Friend Const DefaultWidth As Integer = 9 * 256

        Friend Sub New(sheet As ExcelWorksheet, index As Integer)
            Me.Worksheet = sheet
            Me.Index = index
        End Sub

        Friend ReadOnly Property Worksheet As ExcelWorksheet
        Friend ReadOnly Property Index As Integer

        ''' <summary>Width in 1/256 of a character; 0 means not set.</summary>
        Friend Property Width As Integer

        ''' <summary>The column's cells; Cells(row) counts from 0.</summary>
        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(Worksheet, 0, Index, MaxRows - 1, Index)
            End Get
        End Property

        ''' <summary>Sizes the column to its longest text (bold text counts a little wider), within Excel's 255 characters.</summary>
        Public Sub AutoFit()
            Dim widest As Double = 0
            For Each row As ExcelRow In Worksheet.RowStore.Values
                Dim c As ExcelCell = Nothing
                If Not row.CellStore.TryGetValue(Index, c) OrElse c.Value Is Nothing Then Continue For
                If IsInsideWideMerge(row.Index) Then Continue For
                Dim longestLine As Integer = c.DisplayText.Split(ChrW(10)).Max(Function(l) l.TrimEnd(ChrW(13)).Length)
                Dim w As Double = longestLine * If(c.Style.Font.IsBold, 1.1, 1.0)
                If w > widest Then widest = w
            Next
            If widest = 0 Then
                Width = 0
            Else
                Width = CInt(Math.Min(255, Math.Ceiling(widest) + 2) * 256)
            End If
        End Sub

        ''' <summary>A cell merged across several columns does not size any one of them.</summary>
        Private Function IsInsideWideMerge(rowIndex As Integer) As Boolean
            For Each m As CellRange In Worksheet.MergedRanges
                If m.FirstColumnIndex <> m.LastColumnIndex AndAlso m.Contains(rowIndex, Index) Then Return True
            Next
            Return False
        End Function

    End Class

    Public NotInheritable Class ExcelRowCollection
        Implements IEnumerable(Of ExcelRow)

        Private ReadOnly _sheet As ExcelWorksheet

        Friend Sub New(sheet As ExcelWorksheet)
            _sheet = sheet
        End Sub

        ''' <summary>The row with that number (from 0), made when it does not exist yet.</summary>
        Default Public ReadOnly Property Item(index As Integer) As ExcelRow
            Get
                Return _sheet.GetRow(index)
            End Get
        End Property

        ''' <summary>The rows that exist, top to bottom.</summary>
        Public Function GetEnumerator() As IEnumerator(Of ExcelRow) Implements IEnumerable(Of ExcelRow).GetEnumerator
            Return _sheet.RowStore.Values.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

    End Class

    Public NotInheritable Class ExcelColumnCollection

        Private ReadOnly _sheet As ExcelWorksheet

        Friend Sub New(sheet As ExcelWorksheet)
            _sheet = sheet
        End Sub

        ''' <summary>The column with that number (from 0), made when it does not exist yet.</summary>
        Default Public ReadOnly Property Item(index As Integer) As ExcelColumn
            Get
                Return _sheet.GetColumn(index)
            End Get
        End Property

    End Class

End Namespace
