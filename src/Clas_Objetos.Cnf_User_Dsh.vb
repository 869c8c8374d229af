' Holds colour, font and transparency settings as auto-implemented properties of a value-type
' structure, so assigning it copies every field.
Imports ADODB
Imports Microsoft.VisualBasic.FileIO
Imports GemBox.Spreadsheet.ExcelFile

Partial Public Class Clas_Objetos

    Partial Public Structure Cnf_user_dsh
        Public Property Sc_backcolor() As String
        Public Property Sc_dividercolor1() As String
        Public Property Sc_dividercolor2() As String
        Public Property Sc_font_name() As String
        Public Property Sc_font_size() As Double
        ''' <summary>
        ''' Style flags are Integer rather than Boolean, and nothing here limits their range.
        ''' </summary>
        Public Property Sc_font_bold() As Integer
        Public Property Sc_font_italic() As Integer
        Public Property Sc_font_strikeout() As Integer
        Public Property Sc_font_underline() As Integer
        Public Property Sc_forecolor() As String
        Public Property Sc_transparent() As Integer
    End Structure

End Class
