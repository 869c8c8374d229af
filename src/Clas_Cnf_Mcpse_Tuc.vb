''' <summary>
''' Links a table, its Mcpse-named counterpart and one column to a Tuc id with its Ds text and an
''' Aneel id, together with rule text, a Vigencia date and an Ativo flag. All properties are plain
''' accessors over private fields, and the single constructor assigns every one of them through its
''' setter.
''' </summary>
Public Class Clas_Cnf_Mcpse_Tuc

    Private _id As Double = 0
    Public Property Id() As Double
        Get
            Return _id
        End Get
        Set(ByVal value As Double)
            _id = value
        End Set
    End Property

    Private _table_name As String = String.Empty
    Public Property Table_Name() As String
        Get
            Return _table_name
        End Get
        Set(ByVal value As String)
            _table_name = value
        End Set
    End Property

    Private _table_name_mcpse As String = String.Empty
    Public Property Table_Name_Mcpse() As String
        Get
            Return _table_name_mcpse
        End Get
        Set(ByVal value As String)
            _table_name_mcpse = value
        End Set
    End Property

    Private _column_name As String = String.Empty
    Public Property Column_Name() As String
        Get
            Return _column_name
        End Get
        Set(ByVal value As String)
            _column_name = value
        End Set
    End Property


    Private _rule As String = String.Empty
    Public Property Rule() As String
        Get
            Return _rule
        End Get
        Set(ByVal value As String)
            _rule = value
        End Set
    End Property

    ''' <summary>
    ''' Id_Tuc is a Double, whereas Id_Aneel is a String, so these identifiers need a conversion
    ''' before they can be compared.
    ''' </summary>
    Private _id_tuc As Double = 0
    Public Property Id_Tuc() As Double
        Get
            Return _id_tuc
        End Get
        Set(ByVal value As Double)
            _id_tuc = value
        End Set
    End Property

    Private _ds_tuc As String = String.Empty
    Public Property Ds_Tuc() As String
        Get
            Return _ds_tuc
        End Get
        Set(ByVal value As String)
            _ds_tuc = value
        End Set
    End Property

    Private _id_aneel As String = String.Empty
    Public Property Id_Aneel() As String
        Get
            Return _id_aneel
        End Get
        Set(ByVal value As String)
            _id_aneel = value
        End Set
    End Property
    
    ''' <summary>
    ''' Nothing for a Date is DateTime.MinValue, not a null; the constructor replaces it with
    ''' p_Vigencia.
    ''' </summary>
    Private _vigencia As Date = Nothing
    Public Property Vigencia() As Date
        Get
            Return _vigencia
        End Get
        Set(ByVal value As Date)
            _vigencia = value
        End Set
    End Property

    Private _ativo As Boolean = Nothing
    Public Property Ativo() As Boolean
        Get
            Return _ativo
        End Get
        Set(ByVal value As Boolean)
            _ativo = value
        End Set
    End Property


    ''' <summary>
    ''' The parameter order differs from the declaration order: p_Column_Name comes after p_Id_Aneel
    ''' rather than straight after p_Table_Name_Mcpse. Because its neighbours are also Strings, a
    ''' call that follows the declaration order is not caught by the type checker.
    ''' </summary>
    Public Sub New( _
           ByVal p_Id As Double, _
           ByVal p_Table_Name As String, _
           ByVal p_Table_Name_Mcpse As String, _
           ByVal p_Id_Tuc As Double, _
           ByVal p_Ds_Tuc As String, _
           ByVal p_Id_Aneel As String, _
           ByVal p_Column_Name As String, _
           ByVal p_Rule As String, _
           ByVal p_Vigencia As Date, _
           ByVal p_Ativo As Boolean)

        ' Each setter stores its argument as given, so a Nothing string is kept as Nothing and the
        ' String.Empty initializers do not survive construction.
        Id = p_Id
        Table_Name = p_Table_Name
        Table_Name_Mcpse = p_Table_Name_Mcpse
        Id_Tuc = p_Id_Tuc
        Ds_Tuc = p_Ds_Tuc
        Id_Aneel = p_Id_Aneel
        Column_Name = p_Column_Name
        Rule = p_Rule
        Vigencia = p_Vigencia
        Ativo = p_Ativo
    End Sub

End Class
