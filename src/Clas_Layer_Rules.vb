Public Class Clas_Layer_Rules

    Public Property Id() As Integer

    Public Property Description() As String

    Public Property Id_Cnf_Layer() As Integer

    Public Property Ds_Cnf_Layer() As String

    ''' <summary>
    ''' Retornar el Id de la regla de cnf_layer_rules
    ''' </summary>
    ''' <param name="Id_Cnf_Layer">Id de la capa</param>
    ''' <returns>Id de la primera regla de la capa, o 0 si no existe</returns>
    Public Shared Function Get_Clas_Layer_Rules_Id(ByVal Id_Cnf_Layer As Integer) As Integer
        ' 0 means no rule, whether the list is missing, empty or has no match.
        Dim Id As Integer = 0
        If Clas_Objetos.Layer_Rules IsNot Nothing AndAlso Clas_Objetos.Layer_Rules.Count > 0 Then
            ' The first rule in list order wins when a layer has several.
            Dim Rule = Clas_Objetos.Layer_Rules.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer)
            Id = If(Rule Is Nothing, 0, Rule.Id)
        End If
        Return Id
    End Function

    ''' <summary>
    ''' Retornar los Id de las reglas de cnf_layer_rules
    ''' </summary>
    ''' <param name="Id_Cnf_Layer">Id de la capa</param>
    ''' <returns>Ids de las reglas de la capa</returns>
    Public Shared Function Get_Clas_Layer_Rules_Ids(ByVal Id_Cnf_Layer As Integer) As Integer()
        ' Nothing when the list is missing or empty, but an empty array when nothing matches.
        Dim Id_Regla() As Integer = Nothing
        If Clas_Objetos.Layer_Rules IsNot Nothing AndAlso Clas_Objetos.Layer_Rules.Count > 0 Then
            Id_Regla = (From fn_layer In Clas_Objetos.Layer_Rules
                        Where fn_layer.Id_Cnf_Layer = Id_Cnf_Layer).Select(Function(fn_layer) fn_layer.Id).ToArray
        End If
        Return Id_Regla
    End Function

End Class
