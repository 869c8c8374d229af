Public Class Clas_Layer_Rules_Det


    Public Property Id() As Double

    Public Property Id_Cnf_Layer() As Integer

    Public Property Ds_Cnf_Layer() As String

    Public Property Id_Cnf_Layer_Rules() As Integer

    Public Property Ds_Cnf_Layer_Rules() As String

    Public Property Column_Name() As String

    Public Property Math_Operator() As String

    Public Property Id_Column_Name() As Double
    ''' <summary>
    ''' Retornar los nombres de columna de la regla
    ''' </summary>
    ''' <param name="Id_Cnf_Layer">Id de la capa</param>
    ''' <param name="Id_Cnf_Layer_Rules">Id de la regla</param>
    ''' <returns>Nombres de columna de la regla</returns>
    Public Shared Function Get_Clas_Layer_Rules_Det_Columns(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As String()
        ' Nothing when the list is missing or empty, and an empty array when no line matches the
        ' layer and rule.
        Dim Columns_Name() As String = Nothing
        If Clas_Objetos.Layer_Rules_Det IsNot Nothing AndAlso Clas_Objetos.Layer_Rules_Det.Count > 0 Then
            Columns_Name = (From fn_layer In Clas_Objetos.Layer_Rules_Det
                        Where fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules).Select(Function(fn_layer) fn_layer.Column_Name).ToArray
        End If
        Return Columns_Name
    End Function

    ''' <summary>
    ''' Retornar el nombre de columna de la regla
    ''' </summary>
    ''' <param name="Id_Cnf_Layer">Id de la capa</param>
    ''' <param name="Id_Cnf_Layer_Rules">Id de la regla</param>
    ''' <returns>Nombre de columna, o vacío si no existe</returns>
    Public Shared Function Get_Clas_Layer_Rules_Det_Column_Name(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As String
        Dim Column_Name As String = String.Empty
        If Clas_Objetos.Layer_Rules_Det IsNot Nothing AndAlso Clas_Objetos.Layer_Rules_Det.Count > 0 Then
            ' Only the first matching line in list order is read, so a rule with several lines
            ' gives just its first column.
            Dim Rule_Det = Clas_Objetos.Layer_Rules_Det.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)
            Column_Name = If(Rule_Det Is Nothing, String.Empty, Rule_Det.Column_Name)
        End If
        Return Column_Name
    End Function

    ''' <summary>
    ''' Retornar el operador matematico de la regla
    ''' </summary>
    ''' <param name="Id_Cnf_Layer">Id de la capa</param>
    ''' <param name="Id_Cnf_Layer_Rules">Id de la regla</param>
    ''' <returns>Operador matematico, o vacío si no existe</returns>
    Public Shared Function Get_Clas_Layer_Rules_Det_Math_Operator(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As String
        Dim Math_Operator As String = String.Empty
        If Clas_Objetos.Layer_Rules_Det IsNot Nothing AndAlso Clas_Objetos.Layer_Rules_Det.Count > 0 Then
            ' The operator comes from the same first line as Get_Clas_Layer_Rules_Det_Column_Name,
            ' so the two pair up.
            Dim Rule_Det = Clas_Objetos.Layer_Rules_Det.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)
            Math_Operator = If(Rule_Det Is Nothing, String.Empty, Rule_Det.Math_Operator)
        End If
        Return Math_Operator
    End Function

    ''' <summary>
    ''' Retornar el Id de la columna de la regla
    ''' </summary>
    ''' <param name="Id_Cnf_Layer">Id de la capa</param>
    ''' <param name="Id_Cnf_Layer_Rules">Id de la regla</param>
    ''' <returns>Id de la columna, o 0 si no existe</returns>
    Public Shared Function Get_Clas_Layer_Rules_Det_Id_Column_Name(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Double
        ' 0 both for a missing or empty list and for no match.
        Dim Id As Double = 0
        If Clas_Objetos.Layer_Rules_Det IsNot Nothing AndAlso Clas_Objetos.Layer_Rules_Det.Count > 0 Then
            Dim Rule_Det = Clas_Objetos.Layer_Rules_Det.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)
            Id = If(Rule_Det Is Nothing, 0, Rule_Det.Id_Column_Name)
        End If
        Return Id
    End Function

End Class
