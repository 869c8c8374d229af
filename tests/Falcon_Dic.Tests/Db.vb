''' <summary>
''' Opens the shared connection on the test server (FALCON_TEST_CONNECTION, set by ci/test.sh)
''' and signs in a test user, as the host program does at start-up.
''' </summary>
Public Module Db

    Private ReadOnly Gate As New Object

    Public Sub Open()
        SyncLock Gate
            If Clas_MySQL.Adodb_Connection.State = ADODB.ObjectStateEnum.adStateOpen Then Return
            Dim Connection As String = Environment.GetEnvironmentVariable("FALCON_TEST_CONNECTION")
            If String.IsNullOrEmpty(Connection) Then Throw New InvalidOperationException("FALCON_TEST_CONNECTION is not set: run the tests with ci/test.sh")
            Clas_MySQL.Adodb_Connection.Open(Connection)
            Clas_MySQL.MySql_Schema_Name = "falcon"
            Clas_MySQL.MySql_User_Name = "falcon"
            Clas_Main.Integracao.BD_Falcon = "falcon"
            Clas_Main.Tables_Prefix = "falcon"
            Clas_Main.Usuario.Id = 7
            Clas_Main.Usuario.Name = "Tester O'Neil"
            Clas_Main.Usuario.Identify = "tester"
        End SyncLock
    End Sub

    ''' <summary>Runs a statement on the shared connection.</summary>
    Public Sub Exec(ByVal Sql As String)
        Clas_MySQL.Adodb_Connection.Execute(Sql)
    End Sub

    ''' <summary>The first column of the first row of a query, or Nothing.</summary>
    Public Function Scalar(ByVal Sql As String) As Object
        Dim Rs As New ADODB.Recordset
        If Not Clas_MySQL.Query_Consult(Sql, Rs) OrElse Rs.RecordCount = 0 Then Return Nothing
        Return Rs.Fields(0).Value
    End Function

    ''' <summary>The first column of the first row of a query as text, or Nothing.</summary>
    Public Function Str(ByVal Sql As String) As String
        Dim V As Object = Scalar(Sql)
        Return If(V Is Nothing OrElse IsDBNull(V), Nothing, CStr(V))
    End Function

    ''' <summary>Polls a scalar query until it gives the expected text (a server event has run), for up to 15 s; returns its last value.</summary>
    Public Function Wait_For(ByVal Sql As String, ByVal Expected As String) As String
        Dim Last As String = Nothing
        For I As Integer = 1 To 60
            Last = Str(Sql)
            If Last = Expected Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Return Last
    End Function

End Module
