''' <summary>Reads of single values, lists and counts from the tables of any schema.</summary>
Partial Public Module Mod_Hand

    ''' <summary>The schema named, without backticks; the connected schema when none is named.</summary>
    Friend Function Schema_Or_Connected(ByVal Schema_Name As String) As String
        Dim Name As String = If(Schema_Name, "").Replace("`", "").Trim
        Return If(Name = "", Clas_MySQL.MySql_Schema_Name.Replace("`", ""), Name)
    End Function

    ''' <summary>`schema`.`table` (with its alias when one follows the name: "`equipe` `eq`"), from names given with or without backticks.</summary>
    Friend Function Qualified_Table(ByVal Table_Name As String, ByVal Schema_Name As String) As String
        Dim Parts As String() = (Table_Name.Replace("`", "").Trim & " ").Split(New Char() {" "c}, 2)
        Return "`" & Schema_Or_Connected(Schema_Name) & "`.`" & Parts(0) & "`" & If(Parts(1).Trim = "", "", " `" & Parts(1).Trim & "`")
    End Function

    ''' <summary>A field name as given; a bare name gets backticks, an expression stays as it is.</summary>
    Private Function Field_Expression(ByVal Field As String) As String
        Dim Name As String = Field.Trim
        If Name.StartsWith("`") AndAlso Not Name.EndsWith("`") AndAlso Name.IndexOf("`"c, 1) < 0 Then Name = Name.Replace("`", "")
        If System.Text.RegularExpressions.Regex.IsMatch(Name, "^[A-Za-z_][A-Za-z0-9_]*$") Then Return "`" & Name & "`"
        Return Name
    End Function

    Private Function Where_Clause(ByVal Criterion As String) As String
        Return If(Criterion Is Nothing OrElse Criterion.Trim = "", "", " WHERE " & Criterion)
    End Function

    ''' <summary>
    ''' The field of the first row of the table that matches the criterion; the default when no
    ''' row matches, the value is NULL or the query fails.
    ''' </summary>
    Public Function Get_Value_Field_Table(ByVal Field As String, ByVal Table_Name As String, ByVal Criterion As String, ByVal Default_Value As Object, ByVal Schema_Name As String, Optional ByVal Show_Message As Boolean = False, Optional ByVal Null_As_Default As Boolean = False) As Object
        Dim Rs As New ADODB.Recordset
        Dim Result As Object = Default_Value
        If Clas_MySQL.Query_Consult("SELECT " & Field_Expression(Field) & " FROM " & Qualified_Table(Table_Name, Schema_Name) & Where_Clause(Criterion) & " LIMIT 1", Rs, Show_Message) Then
            If Rs.RecordCount > 0 AndAlso Not IsDBNull(Rs.Fields(0).Value) Then Result = Rs.Fields(0).Value
            Rs.Close()
        End If
        Return Result
    End Function

    ''' <summary>
    ''' The field of every matching row, each wrapped in Quote and joined by Separator (once
    ''' each when Distinct); the default when no row matches.
    ''' </summary>
    Public Function Get_Values_Field_Table(ByVal Field As String, ByVal Table_Name As String, ByVal Criterion As String, ByVal Default_Value As String, ByVal Schema_Name As String, Optional ByVal Show_Message As Boolean = False, Optional ByVal Separator As String = ",", Optional ByVal Quote As String = "", Optional ByVal Distinct As Boolean = False) As String
        Dim Rs As New ADODB.Recordset
        Dim Values As New List(Of String)
        If Clas_MySQL.Query_Consult("SELECT " & If(Distinct, "DISTINCT ", "") & Field_Expression(Field) & " FROM " & Qualified_Table(Table_Name, Schema_Name) & Where_Clause(Criterion), Rs, Show_Message) Then
            Do While Not Rs.EOF
                If Not IsDBNull(Rs.Fields(0).Value) Then Values.Add(Quote & CStr(Rs.Fields(0).Value) & Quote)
                Rs.MoveNext()
            Loop
            Rs.Close()
        End If
        Return If(Values.Count = 0, Default_Value, String.Join(Separator, Values))
    End Function

    ''' <summary>Whether the table has a row matching the criterion.</summary>
    Public Function Valid_Registry_Table(ByVal Field As String, ByVal Table_Name As String, ByVal Criterion As String, Optional ByVal Schema_Name As String = "") As Boolean
        Return Count_Registry_Table(Table_Name, Criterion, Schema_Name) > 0
    End Function

    ''' <summary>How many rows of the table match the criterion.</summary>
    Public Function Count_Registry_Table(ByVal Table_Name As String, ByVal Criterion As String, Optional ByVal Schema_Name As String = "") As Long
        Return CLng(Get_Value_Field_Table("COUNT(*)", Table_Name, Criterion, 0, Schema_Name))
    End Function

    ''' <summary>Whether the table has the column.</summary>
    Public Function Valid_Exist_Column_Name(ByVal Schema_Name As String, ByVal Table_Name As String, ByVal Column_Name As String) As Boolean
        Return Count_Registry_Table(Clas_MySQL.MySql_Schema_Columns,
                                    "`TABLE_SCHEMA` = '" & Clas_Main.Set_String_MySql(Schema_Or_Connected(Schema_Name)) & "' AND `TABLE_NAME` = '" & Clas_Main.Set_String_MySql(Table_Name.Replace("`", "")) &
                                    "' AND `COLUMN_NAME` = '" & Clas_Main.Set_String_MySql(Column_Name.Replace("`", "")) & "'",
                                    Clas_MySQL.MySql_Information_Schema) > 0
    End Function

    ''' <summary>The id of the last row this connection inserted, read back from the table (0 when there is none).</summary>
    Public Function Get_Last_Insert_ID(ByVal Table_Name As String, Optional ByVal Schema_Name As String = "") As Long
        Dim Id As Object = 0
        Dim Rs As New ADODB.Recordset
        If Clas_MySQL.Query_Consult("SELECT LAST_INSERT_ID()", Rs) Then
            Id = Rs.Fields(0).Value
            Rs.Close()
        End If
        If CLng(Id) <= 0 Then Return 0
        Return CLng(Get_Value_Field_Table("`id`", Table_Name, "`id` = " & CLng(Id), 0, Schema_Name))
    End Function

End Module
