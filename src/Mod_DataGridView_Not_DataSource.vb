''' <summary>
''' Builds the columns of a DataGridView that is filled by hand rather than bound to a data source,
''' using the search settings stored for a table or its view.
''' Load_Tables_DataGridView_Not_DataSource resolves the defaults and asks Clas_Pesquisa for the
''' column arrays. When that call succeeds, Initialize_DataGridView turns each entry into a grid
''' column with a header, a value type from the database column type, an alignment and a visibility.
''' The grid's sizing modes are set whether or not columns were built.
''' </summary>
Public Module Mod_DataGridView_Not_DataSource

    Public Sub Load_Tables_DataGridView_Not_DataSource(ByRef DataGridView_Owner As DataGridView, ByVal Table_Name As String, ByVal View As Boolean, Optional Schema_Name As String = "", Optional Type_Valid As Integer = -1)

        Dim Columns_Name(,) As String = Nothing
        Dim Columns_Type() As String = Nothing
        Dim Columns_Key() As String = Nothing

        ' Any negative value, including the default -1, falls back to the grid-visibility setting
        ' type.
        If Type_Valid < 0 Then Type_Valid = Mod_Search_Setting.SS_Visible_Grid

        ' A blank or whitespace-only schema is replaced by the MySQL connection's schema name.
        Schema_Name = CStr(IIf(Schema_Name.Trim.Length = 0, Falcon_Sup.Clas_MySQL.MySql_Schema_Name, Schema_Name))

        ' Settings are read from the view when View is True, e.g. "clientes" becomes
        ' "vw_clientes".
        Dim TableV As String = CStr(IIf(View, "vw_" & Table_Name, Table_Name))


        ' The three arrays start as Nothing and are only read after this call reports success, so
        ' it is expected to fill them.
        If Clas_Pesquisa.Assemble_Columns_Search_Setting(TableV, Columns_Name, Columns_Type, Columns_Key, Schema_Name, Type_Valid, False, False, Nothing, False, View) Then

            ' The arrays are passed by position: the two-dimensional array supplies header text
            ' and alignment, and the second array supplies the column names.
            Call Initialize_DataGridView(DataGridView_Owner, TableV, Schema_Name, Columns_Name, Columns_Type, Columns_Key)

        End If

        With DataGridView_Owner
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
        End With 'DataGridView_Owner

    End Sub

    Private Sub Initialize_DataGridView(ByRef DataGridView_Owner As DataGridView, ByVal Table_Name As String, ByVal Schema_Name As String, ByVal Columns_Friend_Alignment(,) As String, ByVal Columns_Name() As String, ByVal Columns_Filter() As String)

        Dim ColumnName_Real As String = String.Empty
        Dim ColumnType As String = String.Empty

        Dim I_Column As Integer = 0

        ' The grid is given exactly one column per name before any column is indexed below, so the
        ' Columns(I_Column) lookups stay in range.
        DataGridView_Owner.ColumnCount = Columns_Name.GetUpperBound(0) + 1

        With DataGridView_Owner

            For Each ColumnName_Friend As String In Columns_Name

                ' IndexOf returns the first match, so if a name appears twice, both passes
                ' configure the first of those columns.
                I_Column = Array.IndexOf(Columns_Name, ColumnName_Friend)

                ' Backticks are stripped for the metadata lookups, so "`nome`" becomes "nome",
                ' while the column's Name keeps the quoted form.
                ColumnName_Real = ColumnName_Friend.Replace("`", "").Trim

                With .Columns(I_Column)

                    .Name = ColumnName_Friend

                    '/// Header
                    .HeaderText = Columns_Friend_Alignment(I_Column, 0)

                    '/// ValueType
                    ColumnType = Mod_Structure_Table.Get_Data_Type(Table_Name, ColumnName_Real, Schema_Name)
                    ' Unrecognised database types, like the listed text types, fall to String. For
                    ' example, "bigint" maps to Double, not Integer.
                    Select Case ColumnType.ToString.ToLower()

                        Case "varchar", "char", "longtext", "text", "enum", "mediumtext", "set", "varbinary"
                            .ValueType = GetType(String)

                        Case "bigint", "decimal", "double"
                            .ValueType = GetType(Double)

                        Case "int", "tinyint", "smallint", "year"
                            .ValueType = GetType(Integer)

                        Case "bit"
                            .ValueType = GetType(Boolean)

                        Case "date", "datetime", "time", "timestamp"
                            .ValueType = GetType(Date)

                        Case Else
                            .ValueType = GetType(String)

                    End Select

                    ' Column 1 of the settings row holds a one-letter code: "E" gives left, "C"
                    ' gives centre and "D" gives right alignment, and anything else gives left.
                    Select Case Columns_Friend_Alignment(I_Column, 1)

                        Case "E"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case "C"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Case "D"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case Else
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    End Select

                    ' Table_Name here is the view name when the caller asked for a view, so
                    ' visibility is looked up against that name.
                    .Visible = Mod_Search_Setting.Valid_Column_Visible_Grid(Table_Name.Replace("`", ""), ColumnName_Real.Replace("`", ""), Schema_Name)

                End With '.Columns(I_Column)

            Next

        End With 'DataGridView_Owner

    End Sub

End Module
