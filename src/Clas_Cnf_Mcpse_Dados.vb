''' <summary>
''' Carries a configuration record that gives a table a name, a comment, a numeric id and Sg and Ds
''' texts, plus a parallel Mcpse-suffixed set with the same five values, rule text, a Vigencia date
''' and an Ativo flag. Every property is a plain get/set over a private field, with no validation.
''' The one constructor fills all of them in the order the properties are declared, so each instance
''' is complete once built. Unlike Clas_Cnf_Mcpse, it has no owner, parent, column, type attribute,
''' default, Tuc or Aneel fields.
''' </summary>
Public Class Clas_Cnf_Mcpse_Dados
  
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
    Private _table_comment As String = String.Empty
    Public Property Table_Comment() As String
        Get
            Return _table_comment
        End Get
        Set(ByVal value As String)
            _table_comment = value
        End Set
    End Property


    ''' <summary>
    ''' The numeric Id_Table_Name and the text Table_Name are stored independently, and no code here
    ''' checks that they refer to the same table.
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


    ''' <summary>
    ''' The Mcpse id is likewise independent of Table_Name_Mcpse, Sg_Table_Name_Mcpse and
    ''' Ds_Table_Name_Mcpse, so changing one does not update the others.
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
    ''' The Date default is DateTime.MinValue, not a null; the constructor always replaces it with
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

    ''' <summary>
    ''' Nothing converted to Boolean is False.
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
    ''' Parameters come in runs of Strings separated by Doubles, and inside each run a reordered
    ''' argument still compiles, so call sites must follow this exact order.
    ''' </summary>
    Public Sub New( _
           ByVal p_Id As Double, _
           ByVal p_Table_Name As String, _
           ByVal p_Table_Comment As String, _
           ByVal p_Id_Table_Name As Double, _
           ByVal p_Sg_Table_Name As String, _
           ByVal p_Ds_Table_Name As String, _
           ByVal p_Table_Name_Mcpse As String, _
           ByVal p_Table_Comment_Mcpse As String, _
           ByVal p_Id_Table_Name_Mcpse As Double, _
           ByVal p_Sg_Table_Name_Mcpse As String, _
           ByVal p_Ds_Table_Name_Mcpse As String, _
           ByVal p_Rule As String, _
           ByVal p_Vigencia As Date, _
           ByVal p_Ativo As Boolean)

        ' Assignment goes through the setters, so a Nothing string argument is stored as Nothing
        ' rather than the String.Empty initializer.
        Id = p_Id
        Table_Name = p_Table_Name
        Table_Comment = p_Table_Comment
        Id_Table_Name = p_Id_Table_Name
        Sg_Table_Name = p_Sg_Table_Name
        Ds_Table_Name = p_Ds_Table_Name
        Table_Name_Mcpse = p_Table_Name_Mcpse
        Table_Comment_Mcpse = p_Table_Comment_Mcpse
        Id_Table_Name_Mcpse = p_Id_Table_Name_Mcpse
        Sg_Table_Name_Mcpse = p_Sg_Table_Name_Mcpse
        Ds_Table_Name_Mcpse = p_Ds_Table_Name_Mcpse

        ' Rule, Vigencia and Ativo are set last, but each setter only writes its own field, so the
        ' order of these assignments does not change the result.
        Rule = p_Rule
        Vigencia = p_Vigencia
        Ativo = p_Ativo
    End Sub

End Class
