' Stand-in for the Recordset, Fields and Field objects of Microsoft ActiveX Data Objects (ADODB),
' a COM library that is not available here. A Recordset holds the rows of its query client-side
' (as a static cursor would), read through MySqlConnector.
Imports MySqlConnector

Namespace ADODB

    Public Class Recordset

        Private M_Table As Data.DataTable
        Private M_Position As Integer
        Private M_Connection As Connection
        Private M_Fields As Fields

        Friend Property RecordsAffected As Integer

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(M_Table Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ''' <summary>Runs Source on the connection; rows, if any, are read in full and the cursor stands on the first.</summary>
        Public Sub Open(Source As String, ActiveConnection As Connection, Optional CursorType As Integer = -1, Optional LockType As Integer = -1, Optional Options As Integer = -1)
            ' CursorType, LockType and Options are ignored in this stub, and every recordset is
            ' read in full client-side, whatever cursor ADO would have opened.
            Using Command As New MySqlCommand(Source, ActiveConnection.Native)
                Open_Command(Command, ActiveConnection)
            End Using
        End Sub

        ''' <summary>Runs a prepared command (with its parameters) on the connection, as Open does with a text.</summary>
        Friend Sub Open_Command(Command As MySqlCommand, ActiveConnection As Connection)
            M_Connection = ActiveConnection
            ActiveConnection.Run(
                Sub()
                    Using Reader As MySqlDataReader = Command.ExecuteReader()
                        Dim Table As New Data.DataTable
                        If Reader.FieldCount > 0 Then
                            For i As Integer = 0 To Reader.FieldCount - 1
                                Table.Columns.Add(New Data.DataColumn(Reader.GetName(i), Reader.GetFieldType(i)) With {.Caption = Reader.GetName(i)})
                            Next
                            Dim Schema As Data.DataTable = Reader.GetSchemaTable()
                            For Each Row As Data.DataRow In Schema.Rows
                                Dim Column As Data.DataColumn = Table.Columns(CInt(Row("ColumnOrdinal")))
                                Column.ExtendedProperties("table") = Convert.ToString(Row("BaseTableName"))
                                Column.ExtendedProperties("schema") = Convert.ToString(Row("BaseSchemaName"))
                                Column.ExtendedProperties("column") = Convert.ToString(Row("BaseColumnName"))
                                Column.ExtendedProperties("key") = Row("IsKey") IsNot DBNull.Value AndAlso CBool(Row("IsKey"))
                            Next
                            Dim Values(Reader.FieldCount - 1) As Object
                            While Reader.Read()
                                Reader.GetValues(Values)
                                Table.Rows.Add(Values)
                            End While
                            Table.AcceptChanges()
                            M_Table = Table
                        End If
                        ' This stub reads past and drops the result sets after the first, whereas
                        ' ADO keeps them for NextRecordset.
                        Do While Reader.NextResult()
                        Loop
                        RecordsAffected = Reader.RecordsAffected
                    End Using
                End Sub)
            M_Position = 0
            M_Fields = If(M_Table Is Nothing, Nothing, New Fields(Me))
        End Sub

        ''' <summary>
        ''' In this stub, closing a recordset that is already closed does nothing, unlike ADO, which
        ''' raises an error.
        ''' </summary>
        Public Sub Close()
            M_Table = Nothing
            M_Fields = Nothing
        End Sub

        Public ReadOnly Property RecordCount As Integer
            Get
                ' This stub gives -1 for a closed recordset, where ADO raises an error. For an
                ' open one it gives the row count whatever the cursor type, where ADO gives -1 for
                ' a forward-only cursor.
                Return If(M_Table Is Nothing, -1, M_Table.Rows.Count)
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return M_Table Is Nothing OrElse M_Position >= M_Table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return M_Table Is Nothing OrElse M_Position < 0 OrElse M_Table.Rows.Count = 0
            End Get
        End Property

        Public Sub MoveFirst()
            M_Position = 0
        End Sub

        Public Sub MoveNext()
            ' When EOF is True this stub leaves the position where it is, unlike ADO, where
            ' MoveNext raises an error.
            If M_Position < M_Table.Rows.Count Then M_Position += 1
        End Sub

        Public Sub MoveLast()
            M_Position = Math.Max(0, M_Table.Rows.Count - 1)
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return M_Fields
            End Get
        End Property

        ''' <summary>The field of the current row by name or index, so that rs!name works.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Return M_Fields(Index)
            End Get
        End Property

        Friend ReadOnly Property Table As Data.DataTable
            Get
                Return M_Table
            End Get
        End Property

        Friend ReadOnly Property CurrentRow As Data.DataRow
            Get
                If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
                Return M_Table.Rows(M_Position)
            End Get
        End Property

        ''' <summary>
        ''' Writes the changed fields of the current row back to their base table, the row found
        ''' by the key columns of the query (the `id` column where the server names no key).
        ''' </summary>
        Public Sub Update()
            Dim Row As Data.DataRow = CurrentRow
            If Row.RowState <> Data.DataRowState.Modified Then Return
            Dim Changed As New List(Of Data.DataColumn)
            Dim Keys As New List(Of Data.DataColumn)
            For Each Column As Data.DataColumn In M_Table.Columns
                If CBool(Column.ExtendedProperties("key")) Then Keys.Add(Column)
                If Not Equals(Row(Column, Data.DataRowVersion.Original), Row(Column, Data.DataRowVersion.Current)) Then Changed.Add(Column)
            Next
            If Keys.Count = 0 AndAlso M_Table.Columns.Contains("id") Then Keys.Add(M_Table.Columns("id"))
            If Changed.Count = 0 Then Return
            If Keys.Count = 0 Then Throw New InvalidOperationException("The row can't be updated: the query has no key column.")
            Dim First As Data.DataColumn = Changed(0)
            Dim Target As String = QuoteName(CStr(First.ExtendedProperties("table")))
            If CStr(First.ExtendedProperties("schema")) <> "" Then Target = QuoteName(CStr(First.ExtendedProperties("schema"))) & "." & Target
            Using Command As New MySqlCommand()
                Command.Connection = M_Connection.Native
                Dim Sets As New List(Of String)
                Dim Wheres As New List(Of String)
                For i As Integer = 0 To Changed.Count - 1
                    Sets.Add(QuoteName(CStr(Changed(i).ExtendedProperties("column"))) & " = @v" & i)
                    Command.Parameters.AddWithValue("@v" & i, Row(Changed(i)))
                Next
                For i As Integer = 0 To Keys.Count - 1
                    Wheres.Add(QuoteName(CStr(Keys(i).ExtendedProperties("column"))) & " = @k" & i)
                    Command.Parameters.AddWithValue("@k" & i, Row(Keys(i), Data.DataRowVersion.Original))
                Next
                Command.CommandText = "UPDATE " & Target & " SET " & String.Join(", ", Sets) & " WHERE " & String.Join(" AND ", Wheres)
                M_Connection.Run(Sub() Command.ExecuteNonQuery())
            End Using
            Row.AcceptChanges()
        End Sub

        Private Shared Function QuoteName(Name As String) As String
            Return "`" & Name.Replace("`", "``") & "`"
        End Function

    End Class

    Public Class Fields
        Implements IEnumerable

        Private ReadOnly M_Owner As Recordset

        Friend Sub New(Owner As Recordset)
            M_Owner = Owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return M_Owner.Table.Columns.Count
            End Get
        End Property

        ''' <summary>A field by its name (any case) or its index.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Dim Column As Data.DataColumn
                If TypeOf Index Is String Then
                    Column = M_Owner.Table.Columns(CStr(Index))
                    If Column Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name: " & CStr(Index))
                Else
                    Column = M_Owner.Table.Columns(CInt(Index))
                End If
                Return New Field(M_Owner, Column)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim List As New List(Of Field)
            For Each Column As Data.DataColumn In M_Owner.Table.Columns
                List.Add(New Field(M_Owner, Column))
            Next
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Field

        Private ReadOnly M_Owner As Recordset
        Private ReadOnly M_Column As Data.DataColumn

        Friend Sub New(Owner As Recordset, Column As Data.DataColumn)
            M_Owner = Owner
            M_Column = Column
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return M_Column.ColumnName
            End Get
        End Property

        ''' <summary>The value in the current row; DBNull for NULL.</summary>
        Public Property Value As Object
            Get
                Return M_Owner.CurrentRow(M_Column)
            End Get
            Set(NewValue As Object)
                If M_Column.DataType Is GetType(Byte()) OrElse NewValue Is Nothing OrElse IsDBNull(NewValue) Then
                    M_Owner.CurrentRow(M_Column) = If(NewValue, DBNull.Value)
                Else
                    M_Owner.CurrentRow(M_Column) = Convert.ChangeType(NewValue, M_Column.DataType)
                End If
            End Set
        End Property

    End Class

End Namespace
