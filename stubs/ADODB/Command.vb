' Stand-in for the Command, Parameters and Parameter objects of Microsoft ActiveX Data Objects
' (ADODB), a COM library that is not available here. A command runs its text with '?' markers
' bound, in order, to the parameters appended to it, through MySqlConnector.
Imports MySqlConnector

Namespace ADODB

    Public Enum DataTypeEnum
        adVariant = 12
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum


    Public Class Parameter
        Public Property Name As String = ""
        Public Property Type As DataTypeEnum = DataTypeEnum.adVariant
        Public Property Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput
        Public Property Size As Integer
        Public Property Value As Object = DBNull.Value
    End Class

    Public Class Parameters
        Inherits List(Of Parameter)

        Public Sub Append(Item As Parameter)
            Add(Item)
        End Sub

    End Class

    Public Class Command

        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adVariant, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = If(Value, DBNull.Value)}
        End Function

        ''' <summary>Runs the command; a statement that gives rows returns them as an open Recordset.</summary>
        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional Parameters As Object = Nothing, Optional Options As Integer = -1) As Recordset
            Dim Result As New Recordset
            Using Native As New MySqlCommand(CommandText, ActiveConnection.Native)
                For Each Item As Parameter In Me.Parameters
                    Native.Parameters.Add(New MySqlParameter With {.Value = If(Item.Value, DBNull.Value)})
                Next
                Result.Open_Command(Native, ActiveConnection)
            End Using
            RecordsAffected = Result.RecordsAffected
            Return Result
        End Function

    End Class

End Namespace
