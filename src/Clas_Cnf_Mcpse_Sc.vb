''' <summary>
''' Describes a configuration record that combines owner, table and column names with two table
''' descriptions, each an Id, Sg and Ds triple: one for the plain table and one for the Mcpse table.
''' It adds a Tuc id with its Ds text, an Aneel id, rule text, a Vigencia date and an Ativo flag.
''' Each property is a bare accessor over its own private field, so reads and writes have no side
''' effects and accept any value. The single constructor sets everything through the properties, so
''' an instance is fully populated once created, and it holds no table comment fields.
''' </summary>
Public Class Clas_Cnf_Mcpse_Sc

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
    ''' Id_Table_Name is stored separately from Table_Name, Sg_Table_Name and Ds_Table_Name, and
    ''' nothing here keeps them consistent.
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
    ''' Id_Tuc (a Double) and Ds_Tuc (a String) are separate fields, so setting one does not update
    ''' the other.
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
    ''' Id_Aneel is a String, unlike the Double ids, so a value such as "007" is kept exactly as
    ''' given, where a Double would store it as 7.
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
    ''' The Date default is DateTime.MinValue rather than a null, and the constructor overwrites it.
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
    ''' Nothing assigned to a Boolean is False.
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
    ''' The argument order is positional and mixes long String runs with Doubles; for example,
    ''' swapping p_Sg_Table_Name and p_Ds_Table_Name still compiles and silently exchanges the two
    ''' values.
    ''' </summary>
    Public Sub New( _
           ByVal p_Id As Double, _
           ByVal p_Table_Name_Owner As String, _
           ByVal p_Table_Name As String, _
           ByVal p_Column_Name As String, _
           ByVal p_Table_Name_Mcpse As String, _
           ByVal p_Id_Table_Name As Double, _
           ByVal p_Sg_Table_Name As String, _
           ByVal p_Ds_Table_Name As String, _
           ByVal p_Id_Table_Name_Mcpse As Double, _
           ByVal p_Sg_Table_Name_Mcpse As String, _
           ByVal p_Ds_Table_Name_Mcpse As String, _
           ByVal p_Id_Tuc As Double, _
           ByVal p_Ds_Tuc As String, _
           ByVal p_Id_Aneel As String, _
           ByVal p_Rule As String, _
           ByVal p_Vigencia As Date, _
           ByVal p_Ativo As Boolean)

        ' Values go through the property setters, so a Nothing string argument leaves that
        ' property as Nothing rather than String.Empty.
        Id = p_Id
        Table_Name_Owner = p_Table_Name_Owner
        Table_Name = p_Table_Name
        Column_Name = p_Column_Name
        Table_Name_Mcpse = p_Table_Name_Mcpse
        Id_Table_Name = p_Id_Table_Name
        Sg_Table_Name = p_Sg_Table_Name
        Ds_Table_Name = p_Ds_Table_Name
        Id_Table_Name_Mcpse = p_Id_Table_Name_Mcpse
        Sg_Table_Name_Mcpse = p_Sg_Table_Name_Mcpse
        Ds_Table_Name_Mcpse = p_Ds_Table_Name_Mcpse

        ' The Tuc, Aneel, rule and status values are assigned after the table fields, but each
        ' setter is independent, so this order has no effect on the final state.
        Id_Tuc = p_Id_Tuc
        Ds_Tuc = p_Ds_Tuc
        Id_Aneel = p_Id_Aneel
        Rule = p_Rule
        Vigencia = p_Vigencia
        Ativo = p_Ativo

    End Sub
End Class
