''' <summary>
''' Reads layer metadata from the shared list Clas_Objetos.Layer, looking each layer up either by
''' its table name, compared case-insensitively, or by its Id or position in the list. Every lookup
''' first checks that the list exists and has items, and returns 0 or an empty string when it does
''' not. Name-based lookups return the same defaults when no layer matches. Index-based lookups read
''' the list directly, so their index must be a valid position.
''' </summary>
Public Class Clas_Layer
#Region " Propiedades "
    Public Property Id As Integer
    Public Property Name As String
    Public Property Table_Layer As String
    Public Property Order As Integer
    Public Property Geometry As String

#End Region

#Region " Funções "
    ''' <summary>
    ''' FindIndex returns -1 when no table matches, but a missing or empty list returns 0, so a
    ''' result of 0 can also mean there were no layers at all.
    ''' </summary>
    Public Shared Function Get_Layer_Index(ByVal Table_Name As String) As Integer
        Dim Index_Return As Integer = 0
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            Index_Return = Clas_Objetos.Layer.FindIndex(Function(fn_layer) String.Equals(fn_layer.Table_Layer, Table_Name, StringComparison.OrdinalIgnoreCase))
        End If
        Return Index_Return
    End Function
    ''' <summary>
    ''' Matches on the layer Id, not on its position; an unknown Id gives -1, while a missing or
    ''' empty list gives 0.
    ''' </summary>
    Public Shared Function Get_Layer_Index(ByVal Id As Integer) As Integer
        Dim Index_Return As Integer = 0
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            Index_Return = Clas_Objetos.Layer.FindIndex(Function(fn_layer) fn_layer.Id = Id)
        End If
        Return Index_Return
    End Function
    Public Shared Function Get_Layer_Id(ByVal Table_Name As String) As Integer
        Dim Return_Value As Integer = 0
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            ' FirstOrDefault yields Nothing when no layer matches, which is turned into 0 here.
            Dim LayerF As Clas_Layer = Clas_Objetos.Layer.FirstOrDefault(Function(fn_layer) String.Equals(fn_layer.Table_Layer, Table_Name, StringComparison.OrdinalIgnoreCase))
            Return_Value = If(LayerF Is Nothing, 0, LayerF.Id)
        End If
        Return Return_Value
    End Function
    Public Shared Function Get_Layer_Id(ByVal Index As Integer) As Integer
        Dim Return_Value As Integer = 0
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            ' Index must lie between 0 and Count - 1; passing -1 from a failed Get_Layer_Index
            ' makes the List indexer throw ArgumentOutOfRangeException.
            Return_Value = Clas_Objetos.Layer(Index).Id
        End If
        Return Return_Value
    End Function
    Public Shared Function Get_Layer_Order(ByVal Table_Name As String) As Integer
        Dim Return_Value As Integer = 0
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            Dim LayerF As Clas_Layer = Clas_Objetos.Layer.FirstOrDefault(Function(fn_layer) String.Equals(fn_layer.Table_Layer, Table_Name, StringComparison.OrdinalIgnoreCase))
            Return_Value = If(LayerF Is Nothing, 0, LayerF.Order)
        End If
        Return Return_Value
    End Function
    Public Shared Function Get_Layer_Order(ByVal Index As Integer) As Integer
        Dim Return_Value As Integer = 0
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            ' Same index rule as Get_Layer_Id: an index outside the list throws instead of
            ' returning 0.
            Return_Value = Clas_Objetos.Layer(Index).Order
        End If
        Return Return_Value
    End Function
    Public Shared Function Get_Layer_Geometry(ByVal Table_Name As String) As String
        Dim Return_Value As String = String.Empty
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            Dim LayerF As Clas_Layer = Clas_Objetos.Layer.FirstOrDefault(Function(fn_layer) String.Equals(fn_layer.Table_Layer, Table_Name, StringComparison.OrdinalIgnoreCase))
            ' An unmatched table name gives an empty string, the same result as an empty list.
            Return_Value = If(LayerF Is Nothing, "", LayerF.Geometry)
        End If
        Return Return_Value
    End Function
    Public Shared Function Get_Layer_Geometry(ByVal Index As Integer) As String
        Dim Return_Value As String = String.Empty
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            ' The index is not range-checked, so an invalid one throws.
            Return_Value = Clas_Objetos.Layer(Index).Geometry
        End If
        Return Return_Value
    End Function
    Public Shared Function Get_Layer_Table_Layer(ByVal Index As Integer) As String
        Dim Return_Value As String = String.Empty
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            ' Returns the table name at a position, the reverse of the name-based Get_Layer_Index.
            Return_Value = Clas_Objetos.Layer(Index).Table_Layer
        End If
        Return Return_Value
    End Function
    Public Shared Function Set_Layer_Names_String_Array() As String()
        If Clas_Objetos.Layer IsNot Nothing AndAlso _
           Clas_Objetos.Layer.Count > 0 Then
            ' Names come out in list order, so position i of the array matches Layer(i) for the
            ' index-based lookups.
            Return (From Layers In Clas_Objetos.Layer Select Layers.Name).ToArray
        Else
            ' Callers get Nothing, not an empty array, when there are no layers and must check for
            ' it.
            Return Nothing
        End If
    End Function
#End Region
End Class
