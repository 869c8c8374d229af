''' <summary>
''' Represents a filterable column as a list item, holding a numeric key, the column name, and a
''' friendly label that ToString returns for display.
''' </summary>
Public Class Clas_ComboBox_Filter

    Private iintKey As Long
    Private istrColumn_Name As String
    Private istrColumn_Friend As String

    Sub New(ByVal pKey As Long, ByVal pColumn_Name As String, ByVal pColumn_Friend As String)
        iintKey = pKey
        ' Calling ToString on a Nothing column name throws a NullReferenceException, so
        ' pColumn_Name must not be Nothing.
        istrColumn_Name = pColumn_Name.ToString
        istrColumn_Friend = pColumn_Friend
    End Sub

    Public Property Key() As Object
        Get
            Return iintKey
        End Get
        Set(ByVal Value As Object)
            ' CLng rounds fractions to the nearest even integer (2.5 becomes 2, 3.5 becomes 4),
            ' converts Nothing to 0 and throws an InvalidCastException for non-numeric strings;
            ' Key then reads back as a boxed Long.
            iintKey = CLng(Value)
        End Set
    End Property

    Public Property Column_Name() As String
        Get
            Return istrColumn_Name
        End Get
        Set(ByVal Value As String)
            istrColumn_Name = Value
        End Set
    End Property

    Public Property Column_Friend() As String
        Get
            Return istrColumn_Friend
        End Get
        Set(ByVal Value As String)
            istrColumn_Friend = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return istrColumn_Friend
    End Function

End Class
