''' <summary>
''' Audit columns of the signed-in user for the statements the system writes, and the rules that
''' turn control names into table and column names.
''' </summary>
Partial Public Module Mod_Head

    ''' <summary>Mode of Set_User_Table_Name and Set_Values_Columns_Default: the values of an INSERT ... VALUES / SELECT list.</summary>
    Public Const User_Table_Insert As String = "INSERT"

    ''' <summary>Mode of Set_User_Table_Name: assignments of a SET list (the same as "").</summary>
    Public Const User_Table_Update As String = "UPDATE"

    ''' <summary>
    ''' The audit columns of the signed-in user, starting with ", ": assignments for a SET list
    ''' (qualified with the alias when given), or with User_Table_Insert the values in the order
    ''' of Get_User_Column_Name.
    ''' </summary>
    Public Function Set_User_Table_Name(Optional ByVal Mode As String = "", Optional ByVal Table_Alias As String = "") As String
        Dim Id As String = CStr(Clas_Main.Usuario.Id)
        Dim Name As String = "'" & Clas_Main.Set_String_MySql(Clas_Main.Usuario.Name) & "'"
        If Mode = User_Table_Insert Then Return ", " & Id & ", " & Name
        Dim Prefix As String = If(Table_Alias Is Nothing OrElse Table_Alias.Trim = "", "", Table_Alias.Trim & ".")
        Return ", " & Prefix & "`id_usuario` = " & Id & ", " & Prefix & "`ds_usuario` = " & Name
    End Function

    ''' <summary>The audit columns as ", `col`, ..." for the column list of an INSERT.</summary>
    Public Function Get_User_Column_Name() As String
        Return ", `id_usuario`, `ds_usuario`"
    End Function

    ''' <summary>The columns every table fills by default, as ", `col`, ...".</summary>
    Public Function Get_Columns_Default() As String
        Return ", `dt_cadastro`"
    End Function

    ''' <summary>The values of Get_Columns_Default, as ", value, ..." (or assignments for a SET list).</summary>
    Public Function Set_Values_Columns_Default(Optional ByVal Mode As String = "") As String
        If Mode = User_Table_Insert Then Return ", NOW()"
        Return ", `dt_cadastro` = NOW()"
    End Function

End Module
