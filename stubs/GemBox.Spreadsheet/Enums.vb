' Stand-in replacing the commercial GemBox.Spreadsheet component for this build.
' The option and alignment enumerations the callers name.

Namespace GemBox.Spreadsheet

    ''' <summary>Options of <see cref="ExcelFile.LoadXls"/>.</summary>
    Public Enum XlsOptions
        None = 0
    End Enum

    ''' <summary>Options of <see cref="ExcelFile.LoadXlsx"/>.</summary>
    Public Enum XlsxOptions
        None = 0
    End Enum

    ''' <summary>Options of <see cref="ExcelFile.LoadOds"/>.</summary>
    Public Enum OdsOptions
        None = 0
    End Enum

    ''' <summary>
    ''' Field separator of a CSV file. The callers pick the kind with
    ''' CType(CInt(separator = ";"), CsvType): CInt(False) is 0 and CInt(True) is -1,
    ''' so comma is 0 and semicolon is -1.
    ''' </summary>
    Public Enum CsvType
        CommaDelimited = 0
        SemicolonDelimited = -1
        TabDelimited = 1
    End Enum

    Public Enum HorizontalAlignmentStyle
        General = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum VerticalAlignmentStyle
        Top = 0
        Center = 1
        Bottom = 2
    End Enum

End Namespace
