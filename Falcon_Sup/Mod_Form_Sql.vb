''' <summary>
''' The statements of the Falcon_Sup forms. Values are never written into the SQL text: each one
''' is bound to a '?' marker through an ADODB.Command on the shared connection. Schema, table and
''' column names, which can't be parameters, go between backticks.
''' </summary>
Friend Module Mod_Form_Sql

    ''' <summary>A schema, table or column name between backticks, whether or not it came with them.</summary>
    Friend Function Quote_Name(ByVal Name As String) As String
        Return "`" & If(Name, "").Replace("`", "").Trim & "`"
    End Function

    ''' <summary>
    ''' Runs the text on the shared connection with the values bound, in order, to its '?' markers.
    ''' Returns the rows of a query (an open recordset); throws when the server refuses the statement.
    ''' </summary>
    Friend Function Run_Command(ByVal Sql As String, ByVal ParamArray Values() As Object) As ADODB.Recordset
        Dim Command As New ADODB.Command With {.ActiveConnection = Clas_MySQL.Adodb_Connection, .CommandText = Sql}
        For Each Value As Object In Values
            Command.Parameters.Append(Command.CreateParameter("", ADODB.DataTypeEnum.adVariant, ADODB.ParameterDirectionEnum.adParamInput, 0, Value))
        Next
        Return Command.Execute()
    End Function

    ''' <summary>
    ''' The rows of an open recordset as a DataTable (each column typed after its first non-null
    ''' value, so grids sort numbers and dates as such), and the recordset closed. An empty table
    ''' when the recordset is Nothing or closed.
    ''' </summary>
    Friend Function Read_Table(ByVal Recordset As ADODB.Recordset) As DataTable
        Dim Table As New DataTable
        If Recordset Is Nothing OrElse Recordset.State <> ADODB.ObjectStateEnum.adStateOpen Then Return Table
        Dim Count As Integer = Recordset.Fields.Count
        Dim Rows As New List(Of Object())
        Do While Not Recordset.EOF
            Dim Values(Count - 1) As Object
            For Index As Integer = 0 To Count - 1
                Values(Index) = Recordset.Fields(Index).Value
            Next
            Rows.Add(Values)
            Recordset.MoveNext()
        Loop
        For Index As Integer = 0 To Count - 1
            Dim Name As String = Recordset.Fields(Index).Name
            Dim Unique As String = Name
            Dim Suffix As Integer = 1
            Do While Table.Columns.Contains(Unique)
                Suffix += 1
                Unique = Name & "_" & Suffix
            Loop
            Dim Column_Type As Type = GetType(String)
            For Each Values As Object() In Rows
                If Values(Index) IsNot Nothing AndAlso Not IsDBNull(Values(Index)) Then
                    Column_Type = Values(Index).GetType()
                    Exit For
                End If
            Next
            Table.Columns.Add(Unique, Column_Type)
        Next
        For Each Values As Object() In Rows
            Table.Rows.Add(Values)
        Next
        Recordset.Close()
        Return Table
    End Function

    ''' <summary>A cell value as the text shown and compared by the forms ("" for NULL).</summary>
    Friend Function Value_Text(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return Convert.ToString(Value)
    End Function

End Module
