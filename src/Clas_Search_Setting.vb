Imports Falcon_Sup

''' <summary>
''' Settings for one column on the search screen: which table and column it is, its label, and how
''' it is shown, filtered and validated.
''' </summary>
Public Class Clas_Search_Setting
    ''' <summary>
    ''' Every default is replaced by the constructor, which is the only one and sets every property.
    ''' A Nothing argument is stored as Nothing, not as "".
    ''' </summary>
    Private _schema_name As String = ""
    ''' <summary>
    ''' Nome do Schema
    ''' </summary>
    ''' <value>Nome do Schema</value>
    ''' <returns>Nome do Schema</returns>
    Public Property Schema_Name() As String 
        Get ' Retorna o valor da propriedade Schema_Name
            Return _schema_name
        End Get
        Set(ByVal value As String)
            _schema_name = value
        End Set
    End Property

    ''' <summary>
    ''' True shows the table prefix in search results.
    ''' </summary>
    Private _prefix As Boolean = False
    ''' <summary>
    ''' Exibe o prefixo da tabela na busca
    ''' </summary>
    ''' <value>Exibe o prefixo da tabela na busca</value>
    ''' <returns>Exibe o prefixo da tabela na busca</returns>
    Public Property Prefix() As Boolean 
        Get ' Retorna o valor da propriedade Prefix
            Return _prefix
        End Get
        Set(ByVal value As Boolean)
            _prefix = value
        End Set
    End Property

    Private _table_name As String = ""
    ''' <summary>
    ''' Nome da Tabela
    ''' </summary>
    ''' <value>Nome da Tabela</value>
    ''' <returns>Nome da Tabela</returns>
    Public Property Table_Name() As String 
        Get ' Retorna o valor da propriedade Table_Name
            Return _table_name
        End Get
        Set(ByVal value As String)
            _table_name = value
        End Set
    End Property

    Private _column_name As String = ""
    ''' <summary>
    ''' Nome da Coluna
    ''' </summary>
    ''' <value>Nome da Coluna</value>
    ''' <returns>Nome da Coluna</returns>
    Public Property Column_Name() As String 
        Get ' Retorna o valor da propriedade Column_Name
            Return _column_name
        End Get
        Set(ByVal value As String )
            _column_name = value
        End Set
    End Property

    Private _column_friend As String = ""
    ''' <summary>
    ''' Nome Amigável
    ''' </summary>
    ''' <value>Nome Amigável</value>
    ''' <returns>Nome Amigável</returns>
    Public Property Column_Friend() As String 
        Get ' Retorna o valor da propriedade Column_Friend
            Return _column_friend
        End Get
        Set(ByVal value As String)
            _column_friend = value
        End Set
    End Property

    Private _object_type As String = ""
    ''' <summary>
    ''' Tipo de Objeto
    ''' </summary>
    ''' <value>Tipo de Objeto</value>
    ''' <returns>Tipo de Objeto</returns>
    Public Property Object_Type() As String 
        Get ' Retorna o valor da propriedade Object_Type
            Return _object_type
        End Get
        Set(ByVal value As String)
            _object_type = value
        End Set
    End Property

    ''' <summary>
    ''' Alignment is kept as free text. Nothing here checks it against a fixed set of values.
    ''' </summary>
    Private _fields_alignment As String = ""
    ''' <summary>
    ''' Alinhamento
    ''' </summary>
    ''' <value>Alinhamento</value>
    ''' <returns>Alinhamento</returns>
    Public Property Fields_Alignment() As String 
        Get ' Retorna o valor da propriedade Fields_Alignment
            Return _fields_alignment
        End Get
        Set(ByVal value As String)
            _fields_alignment = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is separate from Combo_Filter. Each is set from its own constructor argument.
    ''' </summary>
    Private _fields_filter As Boolean = False
    ''' <summary>
    ''' Filtrável
    ''' </summary>
    ''' <value>Filtrável</value>
    ''' <returns>Filtrável</returns>
    Public Property Fields_Filter() As Boolean 
        Get ' Retorna o valor da propriedade Fields_Filter
            Return _fields_filter
        End Get
        Set(ByVal value As Boolean)
            _fields_filter = value
        End Set
    End Property


    ''' <summary>
    ''' No range or uniqueness check is made here, so two settings may share the same order value.
    ''' </summary>
    Private _fields_order As Integer = 0
    ''' <summary>
    ''' Ordem
    ''' </summary>
    ''' <value>Ordem</value>
    ''' <returns>Ordem</returns>
    Public Property Fields_Order() As Integer 
        Get ' Retorna o valor da propriedade Fields_Order
            Return _fields_order
        End Get
        Set(ByVal value As Integer)
            _fields_order = value
        End Set
    End Property

    ''' <summary>
    ''' Showing a column in the grid and showing it on the search screen are controlled separately.
    ''' </summary>
    Private _fields_visible_grid As Boolean = False
    ''' <summary>
    ''' Visível no Grid
    ''' </summary>
    ''' <value>Visível no Grid</value>
    ''' <returns>Visível no Grid</returns>
    Public Property Fields_Visible_Grid() As Boolean 
        Get ' Retorna o valor da propriedade Fields_Visible_Grid
            Return _fields_visible_grid
        End Get
        Set(ByVal value As Boolean)
            _fields_visible_grid = value
        End Set
    End Property

    Private _fields_visible_search As Boolean = False
    ''' <summary>
    ''' Visível na Busca
    ''' </summary>
    ''' <value>Visível na Busca</value>
    ''' <returns>Visível na Busca</returns>
    Public Property Fields_Visible_Search() As Boolean 
        Get ' Retorna o valor da propriedade Fields_Visible_Search
            Return _fields_visible_search
        End Get
        Set(ByVal value As Boolean)
            _fields_visible_search = value
        End Set
    End Property

    Private _fields_control As Boolean = False
    ''' <summary>
    ''' Tem Controle de Busca
    ''' </summary>
    ''' <value>Tem Controle de Busca</value>
    ''' <returns>Tem Controle de Busca</returns>
    Public Property Fields_Control() As Boolean 
        Get ' Retorna o valor da propriedade Fields_Control
            Return _fields_control
        End Get
        Set(ByVal value As Boolean)
            _fields_control = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored here. Nothing in this class enforces the rule.
    ''' </summary>
    Private _fields_required As Boolean = False
    ''' <summary>
    ''' Requerido
    ''' </summary>
    ''' <value>Requerido</value>
    ''' <returns>Requerido</returns>
    Public Property Fields_Required() As Boolean 
        Get ' Retorna o valor da propriedade Fields_Required
            Return _fields_required
        End Get
        Set(ByVal value As Boolean)
            _fields_required = value
        End Set
    End Property

    Private _fields_dependency As Boolean = False
    ''' <summary>
    ''' Tem Dependência de Busca
    ''' </summary>
    ''' <value>Tem Dependência de Busca</value>
    ''' <returns>Tem Dependência de Busca</returns>
    Public Property Fields_Dependency() As Boolean 
        Get ' Retorna o valor da propriedade Fields_Dependency
            Return _fields_dependency
        End Get
        Set(ByVal value As Boolean)
            _fields_dependency = value
        End Set
    End Property

    ''' <summary>
    ''' The property name differs from its backing field. Both refer to the combo filter flag.
    ''' </summary>
    Private _fields_combo_filter As Boolean = False
    ''' <summary>
    ''' Tem Filtro de Combos
    ''' </summary>
    ''' <value>Tem Filtro de Combos</value>
    ''' <returns>Tem Filtro de Combos</returns>
    Public Property Combo_Filter() As Boolean 
        Get ' Retorna o valor da propriedade Combo_Filter
            Return _fields_combo_filter
        End Get
        Set(ByVal value As Boolean)
            _fields_combo_filter = value
        End Set
    End Property


    ''' <summary>
    ''' Arguments are positional and must follow this exact order: schema, prefix, table, column,
    ''' friendly name, object type, alignment, then the filter flag, the order and the six other flags.
    ''' </summary>
    Public Sub New( _
                  ByVal p_schema_name As String, ByVal p_prefix As Boolean, _
                  ByVal p_table_name As String, ByVal p_column_name As String, ByVal p_column_friend As String, ByVal p_object_type As String, ByVal p_fields_alignment As String, _
                  ByVal p_fields_filter As Boolean, ByVal p_fields_order As Integer, _
                  ByVal p_fields_visible_grid As Boolean,
                  ByVal p_fields_visible_search As Boolean, _
                  ByVal p_fields_control As Boolean, ByVal p_fields_required As Boolean, _
                  ByVal p_fields_dependency As Boolean, ByVal p_fields_combo_filter As Boolean _
                  )

        ' Atribui os Parametros
        Schema_Name = p_schema_name
        ' The properties are assigned in the same order as the parameters. None depends on
        ' another.
        Prefix = p_prefix

        Table_Name = p_table_name
        Column_Name = p_column_name
        Column_Friend = p_column_friend
        Object_Type = p_object_type
        Fields_Alignment = p_fields_alignment

        Fields_Filter = p_fields_filter
        Fields_Order = p_fields_order
        Fields_Visible_Grid = p_fields_visible_grid
        Fields_Visible_Search = p_fields_visible_search

        Fields_Control = p_fields_control
        Fields_Required = p_fields_required
        Fields_Dependency = p_fields_dependency
        Combo_Filter = p_fields_combo_filter

    End Sub
End Class
