''' <summary>
''' The shared connection to MySQL/MariaDB and the reads that run on it. The host program opens
''' Adodb_Connection and sets the schema and user names at sign-in.
''' </summary>
Partial Public Class Clas_MySQL

    ''' <summary>The one connection every query of the system runs on.</summary>
    Public Shared Adodb_Connection As New ADODB.Connection

    ''' <summary>The schema the connection was opened on.</summary>
    Public Shared MySql_Schema_Name As String = ""

    ''' <summary>The server account of the connection (the DEFINER of the events the system creates).</summary>
    Public Shared MySql_User_Name As String = ""

    Public Shared ReadOnly MySql_Information_Schema As String = "information_schema"
    Public Shared ReadOnly MySql_Schema_Tables As String = "TABLES"
    Public Shared ReadOnly MySql_Schema_Columns As String = "COLUMNS"

    ''' <summary>Passed by callers that query the main connection with the default options.</summary>
    Public Const Ent_Main As Boolean = True

    ''' <summary>
    ''' Opens the recordset on the shared connection with a client-side cursor, standing on the
    ''' first row. False, with the error kept in Adodb_Connection.Errors, when the query fails.
    ''' </summary>
    Public Shared Function Query_Consult(ByVal SQL As String, ByRef Recordset As ADODB.Recordset, Optional ByVal Show_Message As Boolean = True, Optional ByVal Client_Cursor As Boolean = True) As Boolean
        If Recordset Is Nothing Then Recordset = New ADODB.Recordset
        If Recordset.State = ADODB.ObjectStateEnum.adStateOpen Then Recordset.Close()
        Try
            Recordset.Open(SQL, Adodb_Connection)
            Return Recordset.State = ADODB.ObjectStateEnum.adStateOpen
        Catch ex As Exception
            Trace.WriteLine("Query_Consult: " & ex.Message & " | " & SQL)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The value of a key of the settings table (`configuracoes` when Table is ""), in the given
    ''' schema or the connected one; the default when the key is missing or empty.
    ''' </summary>
    Public Shared Function Get_Config(ByVal Key As String, ByVal Default_Value As Object, Optional ByVal Schema_Name As String = "", Optional ByVal Table As String = "") As Object
        Dim Value As Object = Mod_Hand.Get_Value_Field_Table("`valor`", If(Table Is Nothing OrElse Table.Trim = "", "configuracoes", Table),
                                                             "`chave` = '" & Clas_Main.Set_String_MySql(Key) & "'", Nothing, If(Schema_Name, ""))
        If Value Is Nothing OrElse IsDBNull(Value) OrElse CStr(Value).Trim = "" Then Return If(Default_Value, "")
        Return CStr(Value)
    End Function

    ''' <summary>Fills the grid with the rows of the query.</summary>
    Public Shared Sub FillDataGrid(ByVal SQL As String, ByRef DataGrid As DataGridView)
        Dim Rs As New ADODB.Recordset
        Dim Table As New DataTable
        If Query_Consult(SQL, Rs) Then
            For i As Integer = 0 To Rs.Fields.Count - 1
                Table.Columns.Add(Rs.Fields(i).Name)
            Next
            Do While Not Rs.EOF
                Dim Row As DataRow = Table.NewRow()
                For i As Integer = 0 To Rs.Fields.Count - 1
                    Row(i) = Rs.Fields(i).Value
                Next
                Table.Rows.Add(Row)
                Rs.MoveNext()
            Loop
            Rs.Close()
        End If
        DataGrid.DataSource = Table
    End Sub

End Class
