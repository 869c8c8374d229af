' Stand-in replacing the commercial GemBox.Spreadsheet component for this build.
' A rectangle of cells of one worksheet.

Namespace GemBox.Spreadsheet

    Public NotInheritable Class CellRange

        Private ReadOnly _sheet As ExcelWorksheet

        Friend Sub New(sheet As ExcelWorksheet, firstRow As Integer, firstColumn As Integer, lastRow As Integer, lastColumn As Integer)
            If firstRow < 0 OrElse firstColumn < 0 OrElse lastRow >= MaxRows OrElse lastColumn >= MaxColumns _
               OrElse firstRow > lastRow OrElse firstColumn > lastColumn Then
                Throw New ArgumentOutOfRangeException(NameOf(firstRow), "The range lies outside the sheet.")
            End If
            _sheet = sheet
            FirstRowIndex = firstRow
            FirstColumnIndex = firstColumn
            LastRowIndex = lastRow
            LastColumnIndex = lastColumn
        End Sub

        Friend ReadOnly Property FirstRowIndex As Integer
        Friend ReadOnly Property FirstColumnIndex As Integer
        Friend ReadOnly Property LastRowIndex As Integer
        Friend ReadOnly Property LastColumnIndex As Integer

        ''' <summary>The cell at (row, column) counted from the range's first cell, from 0.</summary>
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As ExcelCell
            Get
                If row < 0 OrElse row > LastRowIndex - FirstRowIndex Then Throw New ArgumentOutOfRangeException(NameOf(row))
                If column < 0 OrElse column > LastColumnIndex - FirstColumnIndex Then Throw New ArgumentOutOfRangeException(NameOf(column))
                Return _sheet.GetCell(FirstRowIndex + row, FirstColumnIndex + column)
            End Get
        End Property

        ''' <summary>
        ''' The index-th cell of the range, counted from 0 row by row; in a row's Cells that is the
        ''' column, in a column's Cells the row.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Integer) As ExcelCell
            Get
                Dim width As Long = LastColumnIndex - FirstColumnIndex + 1
                Dim height As Long = LastRowIndex - FirstRowIndex + 1
                If index < 0 OrElse index >= width * height Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return _sheet.GetCell(FirstRowIndex + CInt(index \ width), FirstColumnIndex + CInt(index Mod width))
            End Get
        End Property

        ''' <summary>Name of the first cell, such as "A1".</summary>
        Public ReadOnly Property StartPosition As String
            Get
                Return CellName(FirstRowIndex, FirstColumnIndex)
            End Get
        End Property

        ''' <summary>Name of the last cell, such as "D12".</summary>
        Public ReadOnly Property EndPosition As String
            Get
                Return CellName(LastRowIndex, LastColumnIndex)
            End Get
        End Property

        ''' <summary>The range between two cells named as on the sheet ("A2", "A5"), inside this range.</summary>
        Public Function GetSubrange(firstCell As String, lastCell As String) As CellRange
            Dim r1, c1, r2, c2 As Integer
            ParseCellName(firstCell, r1, c1)
            ParseCellName(lastCell, r2, c2)
            Dim sub1 As New CellRange(_sheet, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2))
            If sub1.FirstRowIndex < FirstRowIndex OrElse sub1.LastRowIndex > LastRowIndex _
               OrElse sub1.FirstColumnIndex < FirstColumnIndex OrElse sub1.LastColumnIndex > LastColumnIndex Then
                Throw New ArgumentOutOfRangeException(NameOf(firstCell), firstCell & ":" & lastCell & " lies outside " & StartPosition & ":" & EndPosition & ".")
            End If
            Return sub1
        End Function

        ''' <summary>
        ''' True joins the range's cells into one; it may not overlap another merged range.
        ''' False splits every merged range that overlaps this one.
        ''' </summary>
        Public Property Merged As Boolean
            Get
                Return _sheet.MergedRanges.Any(Function(m) m.SameAs(Me))
            End Get
            Set(value As Boolean)
                If value Then
                    If _sheet.MergedRanges.Any(Function(m) m.SameAs(Me)) Then Return
                    If _sheet.MergedRanges.Any(Function(m) m.Overlaps(Me)) Then
                        Throw New InvalidOperationException(StartPosition & ":" & EndPosition & " overlaps a merged range.")
                    End If
                    If FirstRowIndex <> LastRowIndex OrElse FirstColumnIndex <> LastColumnIndex Then _sheet.MergedRanges.Add(Me)
                Else
                    _sheet.MergedRanges.RemoveAll(Function(m) m.Overlaps(Me))
                End If
            End Set
        End Property

        ''' <summary>Setting a value on this style sets it on every cell of the range.</summary>
        Public ReadOnly Property Style As CellStyle
            Get
                Return New CellStyle(Me)
            End Get
        End Property

        ' ---- inside the component ----

        Friend ReadOnly Property FirstCell As ExcelCell
            Get
                Return _sheet.GetCell(FirstRowIndex, FirstColumnIndex)
            End Get
        End Property

        Friend Iterator Function AllCells() As IEnumerable(Of ExcelCell)
            For r As Integer = FirstRowIndex To LastRowIndex
                For c As Integer = FirstColumnIndex To LastColumnIndex
                    Yield _sheet.GetCell(r, c)
                Next
            Next
        End Function

        Friend Function Contains(row As Integer, column As Integer) As Boolean
            Return row >= FirstRowIndex AndAlso row <= LastRowIndex AndAlso column >= FirstColumnIndex AndAlso column <= LastColumnIndex
        End Function

        Friend Function SameAs(other As CellRange) As Boolean
            Return other.FirstRowIndex = FirstRowIndex AndAlso other.LastRowIndex = LastRowIndex _
                AndAlso other.FirstColumnIndex = FirstColumnIndex AndAlso other.LastColumnIndex = LastColumnIndex
        End Function

        Friend Function Overlaps(other As CellRange) As Boolean
            Return other.FirstRowIndex <= LastRowIndex AndAlso other.LastRowIndex >= FirstRowIndex _
                AndAlso other.FirstColumnIndex <= LastColumnIndex AndAlso other.LastColumnIndex >= FirstColumnIndex
        End Function

    End Class

End Namespace
