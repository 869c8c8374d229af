' Stand-in replacing the commercial GemBox.Spreadsheet component for this build.
' One cell of a worksheet, its style and its font.

Imports System.Globalization

Namespace GemBox.Spreadsheet

    Public NotInheritable Class ExcelCell

        Private _value As Object
        Private _style As CellStyle

        Friend Sub New(row As ExcelRow, columnIndex As Integer)
            Me.Row = row
            Me.ColumnIndex = columnIndex
        End Sub

        Friend ReadOnly Property Row As ExcelRow
        Friend ReadOnly Property ColumnIndex As Integer

        ''' <summary>The cell's content: Nothing (empty), String, a number, Boolean or Date. DBNull is kept as empty.</summary>
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                ' DBNull is stored as an empty cell, so reading it back gives Nothing rather than
                ' DBNull.
                If value Is Nothing OrElse TypeOf value Is DBNull Then
                    _value = Nothing
                Else
                    _value = value
                End If
            End Set
        End Property

        Public ReadOnly Property Style As CellStyle
            Get
                If _style Is Nothing Then _style = New CellStyle()
                Return _style
            End Get
        End Property

        ''' <summary>A cell with a value or a style other than the default counts as used.</summary>
        Friend ReadOnly Property IsUsed As Boolean
            Get
                Return _value IsNot Nothing OrElse (_style IsNot Nothing AndAlso Not _style.IsDefault)
            End Get
        End Property

        Friend ReadOnly Property HasStyle As Boolean
            Get
                Return _style IsNot Nothing AndAlso Not _style.IsDefault
            End Get
        End Property

        ''' <summary>The value as text in the current culture, number formats aside (used to size columns).</summary>
        Friend ReadOnly Property DisplayText As String
            Get
                If _value Is Nothing Then Return ""
                If TypeOf _value Is Date Then
                    Dim d As Date = CDate(_value)
                    Return If(d.TimeOfDay = TimeSpan.Zero, d.ToShortDateString(), d.ToString(CultureInfo.CurrentCulture))
                End If
                Return Convert.ToString(_value, CultureInfo.CurrentCulture)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The look of a cell. A style taken from a <see cref="CellRange"/> passes every value set on it
    ''' to each cell of the range, and reads from the range's first cell.
    ''' </summary>
    Public NotInheritable Class CellStyle

        Private ReadOnly _range As CellRange
        Private _numberFormat As String = ""
        Private _horizontal As HorizontalAlignmentStyle = HorizontalAlignmentStyle.General
        Private _vertical As VerticalAlignmentStyle = VerticalAlignmentStyle.Bottom
        Private ReadOnly _font As ExcelFont

        Friend Sub New()
            _font = New ExcelFont(Me)
        End Sub

        Friend Sub New(range As CellRange)
            Me.New()
            _range = range
        End Sub

        Friend ReadOnly Property Range As CellRange
            Get
                Return _range
            End Get
        End Property

        Public ReadOnly Property Font As ExcelFont
            Get
                Return _font
            End Get
        End Property

        ''' <summary>Format code such as "0.00" or "#"; empty means General.</summary>
        Public Property NumberFormat As String
            Get
                If _range IsNot Nothing Then Return _range.FirstCell.Style.NumberFormat
                Return _numberFormat
            End Get
            Set(value As String)
                If _range IsNot Nothing Then
                    For Each c As ExcelCell In _range.AllCells()
                        c.Style.NumberFormat = value
                    Next
                Else
                    _numberFormat = If(value, "")
                End If
            End Set
        End Property

        Public Property HorizontalAlignment As HorizontalAlignmentStyle
            Get
                If _range IsNot Nothing Then Return _range.FirstCell.Style.HorizontalAlignment
                Return _horizontal
            End Get
            Set(value As HorizontalAlignmentStyle)
                If _range IsNot Nothing Then
                    For Each c As ExcelCell In _range.AllCells()
                        c.Style.HorizontalAlignment = value
                    Next
                Else
                    _horizontal = value
                End If
            End Set
        End Property

        Public Property VerticalAlignment As VerticalAlignmentStyle
            Get
                If _range IsNot Nothing Then Return _range.FirstCell.Style.VerticalAlignment
                Return _vertical
            End Get
            Set(value As VerticalAlignmentStyle)
                If _range IsNot Nothing Then
                    For Each c As ExcelCell In _range.AllCells()
                        c.Style.VerticalAlignment = value
                    Next
                Else
                    _vertical = value
                End If
            End Set
        End Property

        Friend ReadOnly Property IsDefault As Boolean
            Get
                Return _numberFormat = "" AndAlso _horizontal = HorizontalAlignmentStyle.General _
                    AndAlso _vertical = VerticalAlignmentStyle.Bottom AndAlso _font.Weight = ExcelFont.NormalWeight
            End Get
        End Property

        ''' <summary>Bold flag, format and alignments as one key, to share one file style among equal cells.</summary>
        Friend ReadOnly Property Key As String
            Get
                ' The key holds only what this stub's style has: bold, number format and the two
                ' alignments. GemBox's CellStyle also carries borders, fills, wrapping, indent and
                ' more, none of which exist or are saved here.
                Return String.Join(ChrW(1), _font.IsBold.ToString(), _numberFormat, CInt(_horizontal).ToString(), CInt(_vertical).ToString())
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Only the weight is kept for each cell. GemBox's ExcelFont also has a name, size, colour,
    ''' italic and underline, while this stub has a name and size only as the workbook-wide defaults
    ''' on ExcelFile.
    ''' </summary>
    Public NotInheritable Class ExcelFont

        Friend Const NormalWeight As Integer = 400
        Friend Const BoldWeight As Integer = 700

        Private ReadOnly _style As CellStyle
        Private _weight As Integer = NormalWeight

        Friend Sub New(style As CellStyle)
            _style = style
        End Sub

        ''' <summary>100 to 1000; 400 is normal and 700 bold.</summary>
        Public Property Weight As Integer
            Get
                If _style.Range IsNot Nothing Then Return _style.Range.FirstCell.Style.Font.Weight
                Return _weight
            End Get
            Set(value As Integer)
                If value < 100 OrElse value > 1000 Then Throw New ArgumentOutOfRangeException(NameOf(Weight), "A font weight goes from 100 to 1000.")
                If _style.Range IsNot Nothing Then
                    For Each c As ExcelCell In _style.Range.AllCells()
                        c.Style.Font.Weight = value
                    Next
                Else
                    _weight = value
                End If
            End Set
        End Property

        ''' <summary>The file formats keep only bold or not: 700 and above is bold.</summary>
        Friend ReadOnly Property IsBold As Boolean
            Get
                Return Weight >= BoldWeight
            End Get
        End Property

    End Class

    Friend Module ValueKinds

        Friend Function IsNumber(value As Object) As Boolean
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return True
                Case Else
                    Return False
            End Select
        End Function

    End Module

End Namespace
