' Plain stand-in for the commercial GIS SDK's map point type (no rendering): a pair of map
' coordinates.

Namespace TatukGIS.NDK

    ''' <summary>A point in map units. A value type; the default point is (0, 0).</summary>
    Public Structure TGIS_Point

        Public X As Double
        Public Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is TGIS_Point Then
                Dim other As TGIS_Point = DirectCast(obj, TGIS_Point)
                Return X = other.X AndAlso Y = other.Y
            End If
            Return False
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return X.GetHashCode() Xor (Y.GetHashCode() * 397)
        End Function

        Public Overrides Function ToString() As String
            Return "(" & X.ToString(Globalization.CultureInfo.InvariantCulture) & ", " &
                   Y.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function

        Public Shared Operator =(ByVal left As TGIS_Point, ByVal right As TGIS_Point) As Boolean
            Return left.Equals(right)
        End Operator

        Public Shared Operator <>(ByVal left As TGIS_Point, ByVal right As TGIS_Point) As Boolean
            Return Not left.Equals(right)
        End Operator

    End Structure

End Namespace
