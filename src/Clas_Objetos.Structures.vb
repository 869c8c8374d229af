' Groups configuration values into value-type structures nested in the partial Clas_Objetos class:
' integer layer numbers for each kind of network element, integer identifiers for unit group
' types, string names of tables, fields, criteria and parameters held in other databases, and
' colour, font and selection settings. Every member is an auto-implemented property, so no
' structure here has logic or validation of its own.
Imports Falcon_Sup.Cls_Sup
Imports Falcon_Sup.Cls_Sup.Enumerados
Imports ADODB

Partial Public Class Clas_Objetos

    ''' <summary>
    ''' Each property holds one layer number, and one that has not been set reads as 0, the Integer
    ''' default.
    ''' </summary>
    Public Structure Type_Layer_Number

        Property Layer_Conjunto As Integer
        Property Layer_Subestacao As Integer
        Property Layer_Barramento As Integer
        Property Layer_Ponto_Notavel As Integer
        Property Layer_FlyTap As Integer
        Property Layer_Segmento_Media_Tensao As Integer
        Property Layer_Un_Seccionador As Integer
        Property Layer_Un_Compensador As Integer
        Property Layer_Un_Regulador As Integer
        Property Layer_Un_Transformador As Integer
        Property Layer_Segmento_Baixa_Tensao As Integer
        Property Layer_Un_Consumidor As Integer
        Property Layer_Ponto_Iluminacao As Integer
        Property Layer_Ramal_Ligacao As Integer
        Property Layer_Conjunto_Medicao As Integer
        Property Layer_Ponto_Notavel_Estais As Integer

    End Structure

    ''' <summary>
    ''' A structure is copied on assignment and when returned from a property, so setting a member
    ''' on such a copy leaves the source value unchanged.
    ''' </summary>
    Public Structure Tipo_Unidade_Grupo

        Property Id_tipo_unidade_grupo_medidor As Integer
        Property Id_tipo_unidade_grupo_rele As Integer
        Property Id_tipo_unidade_grupo_aterramento As Integer
        Property Id_tipo_unidade_grupo_compensador As Integer
        Property Id_tipo_unidade_grupo_regulador As Integer
        Property Id_tipo_unidade_grupo_seccionador As Integer
        Property Id_tipo_unidade_grupo_transformador As Integer
        Property Id_tipo_unidade_grupo_tran_medida As Integer
    End Structure

    ''' <summary>
    ''' Only names are stored here, as strings, and any member that has not been set is Nothing.
    ''' </summary>
    Public Structure Table_Other_Database

        Property DB_Almox_Table_Material As String

        Property DB_Medicao_Table_Fabricante As String

        Property DB_Veiculos_Table_Veiculo As String

        ''' <summary>
        ''' The Patrimonio table name is kept next to three of its field names and a criterion
        ''' string.
        ''' </summary>
        Property DB_Patrimonio_Table_Patrimonio As String
        Property DB_Patrimonio_Field_TUC As String
        Property DB_Patrimonio_Field_Id As String
        Property DB_Patrimonio_Field_Description As String
        Property DB_Patrimonio_Criterion_Bem_Ativo As String

        Property DB_Vida_Table_Configuracoes As String
        Property DB_Vida_Parametro_Ano_Contabil As String
        Property DB_Vida_Parametro_Mes_Contabil As String

        Property DB_Vida_Table_Ordem As String
        Property DB_Vida_Table_Field_Model_Order As String
        Property DB_Vida_Criterion_Model_Order As String
        Property DB_Vida_Table_Field_Acoc_Order As String
        Property DB_Vida_Table_Field_Id_Order As String

    End Structure

    Partial Public Structure Cnf_user_dsh

        ''' <summary>
        ''' Id is a Double, while the numeric settings below are Integers apart from Na_font_size.
        ''' </summary>
        Property Id As Double
        Property Vd_backcolor As String
        Property Vd_font_name As String
        Property Vd_selectioncolor As String
        Property Vd_selectionoutlineonly As Integer
        Property Vd_seleciontransparency As Integer
        Property Vd_selectionwidth As Integer

        Property Na_backcolor As String
        Property Na_rose_backcolor As String
        Property Na_rose_bordercolor As String
        Property Na_font_name As String
        ''' <summary>
        ''' Font size is the only Double among the Na_ settings, and the bold, italic, strikeout and
        ''' underline switches are Integers.
        ''' </summary>
        Property Na_font_size As Double
        Property Na_font_bold As Integer
        Property Na_font_italic As Integer
        Property Na_font_strikeout As Integer
        Property Na_font_underline As Integer
        Property Na_forecolor As String
        Property Na_style As Integer
        Property Na_transparent As Integer

    End Structure

End Class
