' Holds one row of schema metadata: a column description, a table with its comment, or a
' foreign-key constraint, each filled by its own constructor. All three share one property set, so
' properties that a given constructor skips keep Nothing, 0 or False. Any schema name that is
' empty or only spaces falls back to Clas_MySQL.MySql_Schema_Name.
Imports Falcon_Sup

Public Class Clas_Structure_Table

    Public Sub New(ByVal Table_Name As String,
                   ByVal Column_Name As String,
                   ByVal Ordinal_Position As Integer,
                   ByVal Data_Type As String,
                   ByVal Character_Length As String,
                   ByVal Numeric_Precision As Integer,
                   ByVal Numeric_Scale As Integer,
                   Optional Column_Comment As String = "",
                   Optional Schema_Name As String = "")
        ' Trim is called on Schema_Name, so it must not be Nothing; a value such as "  " trims to
        ' length 0 and takes the default schema. IIf returns Object, which is stored into the
        ' String property.
        Me.Istr_Schema_Name = IIf(Schema_Name.Trim.Length = 0, Clas_MySQL.MySql_Schema_Name, Schema_Name)
        Me.Istr_Table_Name = Table_Name
        Me.Istr_Column_Name = Column_Name
        Me.Iint_Ordinal_Position = Ordinal_Position
        Me.Istr_Data_Type = Data_Type
        Me.Istr_Character_Length = Character_Length
        Me.Iint_Numeric_Precision = Numeric_Precision
        Me.Iint_Numeric_Scale = Numeric_Scale
        Me.Istr_Column_Comment = Column_Comment
    End Sub

    ''' <summary>
    ''' Table-level form: the column, ordinal, type and constraint properties stay unset.
    ''' </summary>
    Public Sub New(ByVal Table_Name As String,
                   ByVal Table_Comment As String,
                   Optional Schema_Name As String = "")
        Me.Istr_Schema_Name = IIf(Schema_Name.Trim.Length = 0, Clas_MySQL.MySql_Schema_Name, Schema_Name)
        Me.Istr_Table_Name = Table_Name
        Me.Istr_Table_Comment = Table_Comment
    End Sub

    ''' <summary>
    ''' Constraint form: here Schema_Name is the required second argument rather than an optional
    ''' last one, yet blank values still get the default. Column type and comment properties stay
    ''' unset.
    ''' </summary>
    Public Sub New(ByVal Constraint_Name As String,
                   ByVal Schema_Name As String,
                   ByVal Table_Name As String,
                   ByVal Column_Name As String,
                   ByVal Referenced_Schema_Name As String,
                   ByVal Referenced_Table_Name As String,
                   ByVal Referenced_Column_Name As String,
                   ByVal Update_Rule As String,
                   ByVal Delete_Rule As String,
                   ByVal Block_Exclude As Boolean)
        Me.Istr_Contraint_Name = Constraint_Name
        Me.Istr_Schema_Name = IIf(Schema_Name.Trim.Length = 0, Clas_MySQL.MySql_Schema_Name, Schema_Name)
        Me.Istr_Table_Name = Table_Name
        Me.Istr_Column_Name = Column_Name
        ' The referenced schema gets the same blank-to-default rule, so a constraint within the
        ' default schema can pass "" for both schemas.
        Me.Istr_Referenced_Schema_Name = IIf(Referenced_Schema_Name.Trim.Length = 0, Clas_MySQL.MySql_Schema_Name, Referenced_Schema_Name)
        Me.Istr_Referenced_Table_Name = Referenced_Table_Name
        Me.Istr_Referenced_Column_Name = Referenced_Column_Name
        Me.Istr_Update_Rule = Update_Rule
        Me.Istr_Delete_Rule = Delete_Rule
        Me.Ibln_Block_Exclude = Block_Exclude
    End Sub

    Public Property Istr_Schema_Name As String
    Public Property Istr_Table_Name As String
    Public Property Istr_Column_Name As String
    Public Property Iint_Ordinal_Position As Integer
    Public Property Istr_Data_Type As String
    ''' <summary>
    ''' The character length is kept as a String, while precision and scale are Integers.
    ''' </summary>
    Public Property Istr_Character_Length As String
    Public Property Iint_Numeric_Precision As Integer
    Public Property Iint_Numeric_Scale As Integer
    Public Property Istr_Table_Comment As String
    Public Property Istr_Column_Comment As String

    ''' <summary>
    ''' The properties from here down are filled only by the constraint constructor.
    ''' </summary>
    Public Property Istr_Contraint_Name As String
    Public Property Istr_Referenced_Schema_Name As String
    Public Property Istr_Referenced_Table_Name As String
    Public Property Istr_Referenced_Column_Name As String
    Public Property Istr_Update_Rule As String
    Public Property Istr_Delete_Rule As String
    Public Property Ibln_Block_Exclude As Boolean

End Class
