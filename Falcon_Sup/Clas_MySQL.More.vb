''' <summary>The clock of the server.</summary>
Partial Public Class Clas_MySQL

    ''' <summary>The date and time of the server (NOW()); the local clock when the server can't be read.</summary>
    Public Shared Function Get_Date_Hour_MySQL() As Date
        Dim Rs As New ADODB.Recordset
        Dim Value As Date = Now
        If Query_Consult("SELECT NOW()", Rs, False) Then
            If Not Rs.EOF AndAlso Not IsDBNull(Rs.Fields(0).Value) Then Value = CDate(Rs.Fields(0).Value)
            Rs.Close()
        End If
        Return Value
    End Function

End Class
