' Holds one versioned SQL step: a version number paired with its query text, both changeable after
' construction. ToString returns only the query, so anything that formats the object gets the SQL.
Imports Falcon_Sup

Public Class Clas_Db_Update

    Private iint_Versao As Long
    Private istr_Query As String

    Public Sub New(ByVal Versao As Long,
                   ByVal Query As String)
        iint_Versao = Versao
        istr_Query = Query
    End Sub

    ''' <summary>
    ''' The property has no declared type, so it is Object; a value assigned here is converted to
    ''' Long on set.
    ''' </summary>
    Public Property Versao()
        Get
            Return iint_Versao
        End Get
        Set(value)
            iint_Versao = value
        End Set
    End Property

    Property Query() As String
        Get
            Return istr_Query
        End Get
        Set(value As String)
            istr_Query = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return istr_Query
    End Function

End Class
