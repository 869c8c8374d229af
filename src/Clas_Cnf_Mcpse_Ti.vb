''' <summary>
''' Column-level mapping with a parent table. It has the fields of Clas_Cnf_Mcpse_Sc minus Rule,
''' plus Table_Name_Parent. The constructor takes Id_Table_Name_Mcpse as text, not as a Double.
''' </summary>
Public Class Clas_Cnf_Mcpse_Ti

    ''' <summary>
    ''' Each Double identifier starts at 0, but the only constructor assigns every property. A
    ''' constructed instance therefore holds 0 only when the caller passed 0. Whole-number values
    ''' stay exact up to 2^53, which is 9,007,199,254,740,992.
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

    ''' <summary>
    ''' Each string field starts as String.Empty, but the setters pass values through unchecked. A
    ''' Nothing given to the constructor is stored as Nothing, and code that calls string members on
    ''' these properties must allow for it.
    ''' </summary>
    Private _table_name_owner As String = String.Empty
    Public Property Table_Name_Owner() As String
        Get
            Return _table_name_owner
        End Get
        Set(ByVal value As String)
            _table_name_owner = value
        End Set
    End Property

    ''' <summary>
    ''' Table_Name_Parent is stored exactly as given. Nothing here compares it with Table_Name or
    ''' Table_Name_Owner, so a parent equal to the table itself is accepted.
    ''' </summary>
    Private _table_name_parent As String = String.Empty
    Public Property Table_Name_Parent() As String
        Get
            Return _table_name_parent
        End Get
        Set(ByVal value As String)
            _table_name_parent = value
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

    ''' <summary>
    ''' Table_Name and Table_Name_Mcpse are both plain strings filled from adjacent constructor
    ''' arguments. Only their order in the call tells them apart.
    ''' </summary>
    Private _table_name As String = String.Empty
    Public Property Table_Name() As String
        Get
            Return _table_name
        End Get
        Set(ByVal value As String)
            _table_name = value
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

    ''' <summary>
    ''' Id_Table_Name arrives as a Double and is stored unchanged. Its Mcpse counterpart below
    ''' arrives as text and is converted, yet both end up as the same numeric type.
    ''' </summary>
    Private _id_table_name As Double = 0
    Public Property Id_Table_Name() As Double
        Get
            Return _id_table_name
        End Get
        Set(ByVal value As Double)
            _id_table_name = value
        End Set
    End Property

    Private _sg_table_name As String = String.Empty
    Public Property Sg_Table_Name() As String
        Get
            Return _sg_table_name
        End Get
        Set(ByVal value As String)
            _sg_table_name = value
        End Set
    End Property


    Private _ds_table_name As String = String.Empty
    Public Property Ds_Table_Name() As String
        Get
            Return _ds_table_name
        End Get
        Set(ByVal value As String)
            _ds_table_name = value
        End Set
    End Property


    ''' <summary>
    ''' Only this property has a constructor argument whose type differs from its own. The text is
    ''' converted once and not kept, so "042" reads back as 42. Any formatting or leading zeros in
    ''' the source value are lost.
    ''' </summary>
    Private _id_table_name_mcpse As Double = 0
    Public Property Id_Table_Name_Mcpse() As Double
        Get
            Return _id_table_name_mcpse
        End Get
        Set(ByVal value As Double)
            _id_table_name_mcpse = value
        End Set
    End Property

    Private _sg_table_name_mcpse As String = String.Empty
    Public Property Sg_Table_Name_Mcpse() As String
        Get
            Return _sg_table_name_mcpse
        End Get
        Set(ByVal value As String)
            _sg_table_name_mcpse = value
        End Set
    End Property

    Private _ds_table_name_mcpse As String = String.Empty
    Public Property Ds_Table_Name_Mcpse() As String
        Get
            Return _ds_table_name_mcpse
        End Get
        Set(ByVal value As String)
            _ds_table_name_mcpse = value
        End Set
    End Property

    ''' <summary>
    ''' Id_Tuc and Ds_Tuc are set independently. Nothing ties the number to the description, so the
    ''' two may disagree if a caller passes mismatched values.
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

    ''' <summary>
    ''' Id_Aneel is text, unlike the numeric Id_Tuc, and is compared as a string.
    ''' </summary>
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
    ''' Date.MinValue, not a null, when the caller passes Nothing.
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
    ''' Nothing for a Boolean is False.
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
    ''' Table_Name_Mcpse comes before Table_Name here, the reverse of Clas_Cnf_Mcpse_Sc. Both are
    ''' strings, so a swapped positional call compiles silently.
    ''' </summary>
    Public Sub New( _
           ByVal p_Id As Double, _
           ByVal p_Table_Name_Owner As String, _
           ByVal p_Table_Name_Parent As String, _
           ByVal p_Table_Name_Mcpse As String, _
           ByVal p_Table_Name As String, _
           ByVal p_Column_Name As String, _
           ByVal p_Id_Table_Name As Double, _
           ByVal p_Sg_Table_Name As String, _
           ByVal p_Ds_Table_Name As String, _
           ByVal p_Id_Table_Name_Mcpse As String, _
           ByVal p_Sg_Table_Name_Mcpse As String, _
           ByVal p_Ds_Table_Name_Mcpse As String, _
           ByVal p_Id_Tuc As Double, _
           ByVal p_Ds_Tuc As String, _
           ByVal p_Id_Aneel As String, _
           ByVal p_Vigencia As Date, _
           ByVal p_Ativo As Boolean)

        ' Every assignment goes through the public property rather than the backing field. Any
        ' check later added to a setter also runs during construction, and an exception it raises
        ' stops creation partway.
        Id = p_Id
        Table_Name_Owner = p_Table_Name_Owner
        Table_Name_Parent = p_Table_Name_Parent
        Table_Name_Mcpse = p_Table_Name_Mcpse
        Table_Name = p_Table_Name
        Column_Name = p_Column_Name
        Id_Table_Name = p_Id_Table_Name
        Sg_Table_Name = p_Sg_Table_Name
        Ds_Table_Name = p_Ds_Table_Name
        ' CDbl parses with the current culture, so a separator as in "1,5" is read differently by
        ' locale. An empty or non-numeric string throws InvalidCastException and no object is
        ' created. Whole text such as "42" gives 42.
        Id_Table_Name_Mcpse = CDbl(p_Id_Table_Name_Mcpse)
        ' The properties after the conversion are still assigned in order. Because a failed
        ' conversion throws out of the constructor, no caller ever sees an object with only the
        ' earlier fields set.
        Sg_Table_Name_Mcpse = p_Sg_Table_Name_Mcpse
        Ds_Table_Name_Mcpse = p_Ds_Table_Name_Mcpse
        Id_Tuc = p_Id_Tuc
        Ds_Tuc = p_Ds_Tuc
        Id_Aneel = p_Id_Aneel
        ' Date is a value type, so the stored Vigencia is independent of the caller's variable. No
        ' range check is applied, and any date, including Date.MinValue, is kept as passed.
        Vigencia = p_Vigencia
        ' Ativo is the last field set. Its value decides nothing inside this class, which exposes
        ' it unchanged.
        Ativo = p_Ativo
    End Sub

End Class
