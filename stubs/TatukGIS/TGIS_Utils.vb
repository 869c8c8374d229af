' Plain stand-in for the commercial GIS SDK's helper functions (no rendering): the conversions
' between the drawing-style enumerations and the text stored for them.

Namespace TatukGIS.NDK

    ''' <summary>
    ''' Text to style and back. ConstructParam* gives the member name; Param* reads a member name
    ''' (any case, surrounding spaces ignored) or the number of a defined member, and gives the
    ''' caller's default for any other text, so each pair round-trips.
    ''' </summary>
    Public NotInheritable Class TGIS_Utils

        Private Sub New()
        End Sub

        Public Shared Function ParamPen(ByVal value As String, ByVal defaultValue As TGIS_PenStyle) As TGIS_PenStyle
            Return ParseStyle(Of TGIS_PenStyle)(value, defaultValue)
        End Function

        Public Shared Function ConstructParamPen(ByVal value As TGIS_PenStyle) As String
            Return value.ToString()
        End Function

        Public Shared Function ParamPattern(ByVal value As String, ByVal defaultValue As TGIS_BrushStyle) As TGIS_BrushStyle
            Return ParseStyle(Of TGIS_BrushStyle)(value, defaultValue)
        End Function

        Public Shared Function ConstructParamPattern(ByVal value As TGIS_BrushStyle) As String
            Return value.ToString()
        End Function

        Public Shared Function ParamPosition(ByVal value As String, ByVal defaultValue As TGIS_LabelPosition) As TGIS_LabelPosition
            Return ParseStyle(Of TGIS_LabelPosition)(value, defaultValue)
        End Function

        Public Shared Function ConstructParamPosition(ByVal value As TGIS_LabelPosition) As String
            Return value.ToString()
        End Function

        Public Shared Function ParamAlignment(ByVal value As String, ByVal defaultValue As TGIS_LabelAlignment) As TGIS_LabelAlignment
            Return ParseStyle(Of TGIS_LabelAlignment)(value, defaultValue)
        End Function

        Public Shared Function ConstructParamAlignment(ByVal value As TGIS_LabelAlignment) As String
            Return value.ToString()
        End Function

        ''' <summary>
        ''' The member the text names, or defaultValue. Text naming several members ("A, B") or an
        ''' undefined number is not a member.
        ''' </summary>
        Private Shared Function ParseStyle(Of T As Structure)(ByVal value As String, ByVal defaultValue As T) As T
            If value Is Nothing Then Return defaultValue
            Dim text As String = value.Trim()
            If text.Length = 0 OrElse text.Contains(",") Then Return defaultValue
            Dim parsed As T = Nothing
            If [Enum].TryParse(text, True, parsed) AndAlso [Enum].IsDefined(GetType(T), parsed) Then
                Return parsed
            End If
            Return defaultValue
        End Function

    End Class

End Namespace
