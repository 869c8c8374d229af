''' <summary>Text clean-up of the values typed into a form.</summary>
Partial Public Module Mod_Head

    ''' <summary>The digits of the text, in order ("A12" gives "12"); "" when there are none.</summary>
    Public Function Numeric_Only(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return New String(Value.Where(Function(C) C >= "0"c AndAlso C <= "9"c).ToArray())
    End Function

    ''' <summary>
    ''' The text without its formatting: with Remove_Format only letters and digits are kept (the
    ''' literals and blanks of a mask go, "123.456.789-00" gives "12345678900"); without, it is only
    ''' trimmed.
    ''' </summary>
    Public Function Remove_Character_Special(ByVal Value As String, Optional ByVal Remove_Format As Boolean = True) As String
        If Value Is Nothing Then Return ""
        If Not Remove_Format Then Return Value.Trim
        Return New String(Value.Where(Function(C) Char.IsLetterOrDigit(C)).ToArray())
    End Function

End Module
