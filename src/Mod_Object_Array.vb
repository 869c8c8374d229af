Module Mod_Object_Array

    ''' <summary>
    ''' Returns the values of one named column, either from the selected rows or from every row.
    ''' When there are no rows to read, it returns Nothing.
    ''' </summary>
    Public Function Get_Rows_In_Specific_Column_DataGridView(ByVal DataGridView_Owner As DataGridView, ByVal Column_Name As String, Optional SelectRows As Boolean = True) As Object()

        Dim Get_Rows As Object() = Nothing
        Dim Emp_Count As Integer = 0

        With DataGridView_Owner

            If SelectRows Then

                If .SelectedRows.Count > 0 Then
                    ' The array is sized before the column is found. If no column has that name,
                    ' the caller gets an array of Nothing values.
                    ReDim Get_Rows(.SelectedRows.Count - 1)

                    For Each Column As DataGridViewColumn In .Columns

                        If Column.Name = Column_Name Then

                            For Each Row As DataGridViewRow In .SelectedRows

                                ' Selected rows are stored in the order SelectedRows enumerates
                                ' them, which is not necessarily their order on screen.
                                Get_Rows(Emp_Count) = Row.Cells(Column.Index).Value

                                Emp_Count += 1

                            Next 'Row
                            Exit For

                        End If

                    Next 'Column

                End If

            Else

                If .Rows.Count > 0 Then
                    ' Rows.Count includes the grid's new-row placeholder when adding is allowed,
                    ' so the last slot can hold that row's empty value.
                    ReDim Get_Rows(.Rows.Count - 1)

                    For Each Column As DataGridViewColumn In .Columns

                        If Column.Name = Column_Name Then

                            For Each Row As DataGridViewRow In .Rows

                                ' Here slots are filled by Row.Index, so the result lines up with
                                ' grid positions.
                                Get_Rows(Row.Index) = Row.Cells(Column.Index).Value

                            Next 'Row
                            Exit For

                        End If

                    Next 'Column

                End If

            End If 'SelectedRows

        End With 'DataGridView_Owner

        Get_Rows_In_Specific_Column_DataGridView = Get_Rows

    End Function

    ''' <summary>
    ''' Fetches the comma-joined voltage-group ids from the consumer-unit view for a criterion and
    ''' converts them to numbers.
    ''' </summary>
    Public Function Get_Unity_Consumer_Id_Type_Group_Voltage(ByVal Criterion As String) As Double()

        Dim Data_Distinct() As String = Nothing
        Dim Data_Double() As Double = Nothing

        Dim Count As Integer = 0

        ' A whitespace-only criterion is passed as an empty string. The returned text is split on
        ' commas with no limit on the number of parts.
        Data_Distinct = Split(Falcon_Sup.Mod_Hand.Get_Values_Field_Table(Clas_Objetos.CO_Column_Id_Tipo_Grupo_Tensao, Clas_Objetos.CO_View_Un_Consumidor, CStr(IIf(Criterion.Trim.Length > 0, Criterion, "")), CStr(0), Falcon_Sup.Clas_Main.Integracao.BD_Falcon, False, ",", "", True), ",", -1)
        ReDim Data_Double(Data_Distinct.GetUpperBound(0))

        For Each Value As String In Data_Distinct
            ' Non-numeric parts become 0, so "3,7,x" yields {3, 7, 0}, and the array length always
            ' matches the number of parts.
            Data_Double(Count) = CDbl(IIf(IsNumeric(Value), Value, 0))
            Count += 1
        Next

        Get_Unity_Consumer_Id_Type_Group_Voltage = Data_Double

    End Function

End Module
