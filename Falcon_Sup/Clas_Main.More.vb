''' <summary>Checks of the catalogue and of the fields of a form, and the period of a date.</summary>
Partial Public Class Clas_Main

    ''' <summary>Whether the schema ("" for the connected one) has the table; names come with or without backticks.</summary>
    Public Shared Function VerificaSeExisteTabela(ByVal Table_Name As String, ByVal Schema_Name As String) As Boolean
        Return Mod_Hand.Count_Registry_Table(Clas_MySQL.MySql_Schema_Tables,
                                             "`TABLE_SCHEMA` = '" & Set_String_MySql(Mod_Hand.Schema_Or_Connected(Schema_Name)) & "' AND `TABLE_NAME` = '" & Set_String_MySql(Table_Name.Replace("`", "").Trim) & "'",
                                             Clas_MySQL.MySql_Information_Schema) > 0
    End Function

    ''' <summary>
    ''' The message that lists the required fields left empty ("" when all are filled): a blank
    ''' text or masked box, or a combo with items and none chosen. A field is named by its
    ''' AccessibleName, else by its column (Txt_Km gives "Km").
    ''' </summary>
    Public Shared Function TestarCampos(ByVal Campos() As Control) As String
        Dim Missing As New List(Of String)
        If Campos Is Nothing Then Return ""
        For Each Campo As Control In Campos
            If Campo Is Nothing Then Continue For
            Dim Empty As Boolean = False
            If TypeOf Campo Is TextBox OrElse TypeOf Campo Is MaskedTextBox Then
                Empty = Mod_Head.Remove_Character_Special(Campo.Text, TypeOf Campo Is MaskedTextBox).Trim = ""
            ElseIf TypeOf Campo Is ComboBox Then
                Dim Combo As ComboBox = CType(Campo, ComboBox)
                Empty = If(Combo.Items.Count > 0, Combo.SelectedIndex < 0, Combo.Text.Trim = "")
            End If
            If Empty Then
                Missing.Add(If(String.IsNullOrWhiteSpace(Campo.AccessibleName),
                               StrConv(Mod_Head.Normalize_Column_Name(Campo.Name).Replace("_", " "), VbStrConv.ProperCase),
                               Campo.AccessibleName))
            End If
        Next
        If Missing.Count = 0 Then Return ""
        Return If(Missing.Count = 1, "O campo abaixo é obrigatório:", "Os campos abaixo são obrigatórios:") & vbNewLine & vbNewLine & String.Join(vbNewLine, Missing)
    End Function

    ''' <summary>
    ''' Widens the two dates to the half of the month that holds the first: the 1st 00:00:00 to
    ''' the 15th 23:59:59, or the 16th 00:00:00 to the last day 23:59:59.
    ''' </summary>
    Public Shared Sub Get_Period_Between_Dates(ByRef Date_Start As Date, ByRef Date_Finish As Date)
        Dim Day As Date = Date_Start.Date
        Dim Month_Start As New Date(Day.Year, Day.Month, 1)
        If Day.Day <= 15 Then
            Date_Start = Month_Start
            Date_Finish = Month_Start.AddDays(15).AddSeconds(-1)
        Else
            Date_Start = Month_Start.AddDays(15)
            Date_Finish = Month_Start.AddMonths(1).AddSeconds(-1)
        End If
    End Sub

End Class
