''' <summary>
''' Holds one configuration record as a flat set of read/write properties, each backed by a private
''' field and exposed without validation or side effects. The single constructor takes every value
''' by position and assigns it through the matching property, so a new instance is fully populated
''' and the field initializers matter only until that body runs. Besides table and column naming
''' fields, it carries a type attribute, a default value, rule text, two identifiers, the Vigencia
''' date and the Ativo flag.
''' </summary>
Public Class Clas_Cnf_Mcpse
    ''' <summary>
    ''' Id is a Double, so whole-number keys compare exactly up to 2^53; beyond that, neighbouring
    ''' integers can collapse into the same stored value.
    ''' </summary>
    Private _id As Double = 0
    Public Property Id() As Double
        Get
            Return _id
        End Get
        Set(ByVal value As Double)
            _id = value
        End Set
    End Property

    Private _table_name_owner As String = String.Empty
    Public Property Table_Name_Owner() As String
        Get
            Return _table_name_owner
        End Get
        Set(ByVal value As String)
            _table_name_owner = value
        End Set
    End Property

    Private _table_name_parent As String = String.Empty
    Public Property Table_Name_Parent() As String
        Get
            Return _table_name_parent
        End Get
        Set(ByVal value As String)
            _table_name_parent = value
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

    Private _table_comment As String = String.Empty
    Public Property Table_Comment() As String
        Get
            Return _table_comment
        End Get
        Set(ByVal value As String)
            _table_comment = value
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

    Private _table_name_mcpse As String = String.Empty
    Public Property Table_Name_Mcpse() As String
        Get
            Return _table_name_mcpse
        End Get
        Set(ByVal value As String)
            _table_name_mcpse = value
        End Set
    End Property

    Private _table_comment_mcpse As String = String.Empty
    Public Property Table_Comment_Mcpse() As String
        Get
            Return _table_comment_mcpse
        End Get
        Set(ByVal value As String)
            _table_comment_mcpse = value
        End Set
    End Property

    Private _type_attribute As String = String.Empty
    Public Property Type_Attribute() As String
        Get
            Return _type_attribute
        End Get
        Set(ByVal value As String)
            _type_attribute = value
        End Set
    End Property

    Private _default As String = String.Empty
    ''' <summary>
    ''' Value_Default is the public name for both the _default field and the constructor argument
    ''' p_Default, so a rename has to cover all three names.
    ''' </summary>
    Public Property Value_Default() As String
        Get
            Return _default
        End Get
        Set(ByVal value As String)
            _default = value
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
    ''' Id_Tuc is numeric while Id_Aneel is a String, so the two identifiers cannot be compared or
    ''' exchanged without a conversion.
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
    ''' For a Date field, Nothing means DateTime.MinValue rather than a null, so an unset Vigencia
    ''' cannot be told apart from that value.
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

    ''' <summary>
    ''' Assigning Nothing to a Boolean yields False, so Ativo starts out False.
    ''' </summary>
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
    ''' Arguments are positional and many neighbouring ones are Strings, so swapping two of them at
    ''' a call site still compiles and stores the values in the wrong properties.
    ''' </summary>
    Public Sub New( _
           ByVal p_Id As Double, _
           ByVal p_Table_Name_Owner As String, _
           ByVal p_Table_Name_Parent As String, _
           ByVal p_Table_Name As String, _
           ByVal p_Table_Comment As String, _
           ByVal p_Column_Name As String, _
           ByVal p_Table_Name_Mcpse As String, _
           ByVal p_Table_Comment_Mcpse As String, _
           ByVal p_Type_Attribute As String, _
           ByVal p_Default As String, _
           ByVal p_Rule As String, _
           ByVal p_Id_Tuc As Double, _
           ByVal p_Id_Aneel As String, _
           ByVal p_Vigencia As Date, _
           ByVal p_Ativo As Boolean)

        ' Each argument passes through its property setter, so a Nothing string argument replaces
        ' the String.Empty initializer and the property reads back Nothing.
        Id = p_Id
        Table_Name_Owner = p_Table_Name_Owner
        Table_Name_Parent = p_Table_Name_Parent
        Table_Name = p_Table_Name
        Table_Comment = p_Table_Comment
        Column_Name = p_Column_Name
        Table_Name_Mcpse = p_Table_Name_Mcpse
        Table_Comment_Mcpse = p_Table_Comment_Mcpse
        Type_Attribute = p_Type_Attribute
        Value_Default = p_Default
        Rule = p_Rule
        Id_Tuc = p_Id_Tuc
        Id_Aneel = p_Id_Aneel
        Vigencia = p_Vigencia
        Ativo = p_Ativo

    End Sub

End Class
