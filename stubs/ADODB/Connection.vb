' Stand-in for the Connection object of Microsoft ActiveX Data Objects (ADODB), a COM library
' that is not available here. It runs the given SQL for real through MySqlConnector.
Imports MySqlConnector

Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection

        Private ReadOnly M_Errors As New Errors
        Private M_Connection As MySqlConnection

        Public Property ConnectionString As String = ""

        Public ReadOnly Property Errors As Errors
            Get
                Return M_Errors
            End Get
        End Property

        Public ReadOnly Property State As ObjectStateEnum
            Get
                If M_Connection IsNot Nothing AndAlso M_Connection.State = Data.ConnectionState.Open Then Return ObjectStateEnum.adStateOpen
                Return ObjectStateEnum.adStateClosed
            End Get
        End Property

        ''' <summary>The MySqlConnector connection underneath, for the Recordset.</summary>
        Friend ReadOnly Property Native As MySqlConnection
            Get
                Return M_Connection
            End Get
        End Property

        ''' <summary>
        ''' Opens the connection. Keys of an ODBC-style string that MySqlConnector does not know
        ''' (DRIVER, OPTION) are dropped; user variables are allowed since event bodies hold '@'.
        ''' </summary>
        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim Builder As New MySqlConnectionStringBuilder()
            For Each Part As String In Me.ConnectionString.Split(";"c)
                Dim Pos As Integer = Part.IndexOf("="c)
                If Pos <= 0 Then Continue For
                Dim Key As String = Part.Substring(0, Pos).Trim()
                If Key.Equals("driver", StringComparison.OrdinalIgnoreCase) OrElse Key.Equals("option", StringComparison.OrdinalIgnoreCase) OrElse Key.Equals("provider", StringComparison.OrdinalIgnoreCase) Then Continue For
                Builder(Key) = Part.Substring(Pos + 1).Trim()
            Next
            If UserID <> "" Then Builder.UserID = UserID
            If Password <> "" Then Builder.Password = Password
            Builder.AllowUserVariables = True
            Builder.ConvertZeroDateTime = True
            Builder.TreatTinyAsBoolean = False
            M_Connection = New MySqlConnection(Builder.ConnectionString)
            Run(Sub() M_Connection.Open())
        End Sub

        Public Sub Close()
            If M_Connection IsNot Nothing Then M_Connection.Close()
        End Sub

        ''' <summary>Runs any statement; a statement that gives rows returns them as an open Recordset.</summary>
        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            Dim Result As New Recordset
            Result.Open(CommandText, Me)
            RecordsAffected = Result.RecordsAffected
            Return Result
        End Function

        ''' <summary>Runs an action against the server, reporting a failure through Errors, then rethrowing it.</summary>
        Friend Sub Run(Action As Action)
            M_Errors.Clear()
            Try
                Action()
            Catch ex As MySqlException
                M_Errors.Add(New [Error](ex.Message, ex.Number))
                Throw New Runtime.InteropServices.COMException(ex.Message, ex)
            End Try
        End Sub

    End Class

    Public Class [Error]
        Public ReadOnly Property Description As String
        Public ReadOnly Property NativeError As Integer

        Public Sub New(Description As String, NativeError As Integer)
            Me.Description = Description
            Me.NativeError = NativeError
        End Sub
    End Class

    Public Class Errors
        Inherits List(Of [Error])

        Default Public Overloads ReadOnly Property Item(Index As Object) As [Error]
            Get
                Return MyBase.Item(CInt(Index))
            End Get
        End Property
    End Class

End Namespace
