' Plain stand-in for the commercial GIS SDK's colour type (no rendering): four 8-bit channels,
' packed as one 32-bit ARGB number with alpha in the top byte and blue in the lowest.

Namespace TatukGIS.NDK

    ''' <summary>
    ''' An ARGB colour. A value type: a default (uninitialised) TGIS_Color and New TGIS_Color are
    ''' the same colour, 0 in every channel.
    ''' </summary>
    Public Structure TGIS_Color

        Private ReadOnly _A As Byte
        Private ReadOnly _R As Byte
        Private ReadOnly _G As Byte
        Private ReadOnly _B As Byte

        Private Sub New(ByVal a As Byte, ByVal r As Byte, ByVal g As Byte, ByVal b As Byte)
            _A = a
            _R = r
            _G = g
            _B = b
        End Sub

        ''' <summary>Alpha channel (255 is opaque).</summary>
        Public ReadOnly Property A As Byte
            Get
                Return _A
            End Get
        End Property

        ''' <summary>Red channel.</summary>
        Public ReadOnly Property R As Byte
            Get
                Return _R
            End Get
        End Property

        ''' <summary>Green channel.</summary>
        Public ReadOnly Property G As Byte
            Get
                Return _G
            End Get
        End Property

        ''' <summary>Blue channel.</summary>
        Public ReadOnly Property B As Byte
            Get
                Return _B
            End Get
        End Property

        ''' <summary>A colour from its four channels.</summary>
        Public Shared Function FromARGB(ByVal a As Byte, ByVal r As Byte, ByVal g As Byte, ByVal b As Byte) As TGIS_Color
            Return New TGIS_Color(a, r, g, b)
        End Function

        ''' <summary>A colour from a packed value: &amp;HAARRGGBB.</summary>
        Public Shared Function FromARGB(ByVal argb As UInteger) As TGIS_Color
            Return New TGIS_Color(CByte((argb >> 24) And &HFFUI),
                                  CByte((argb >> 16) And &HFFUI),
                                  CByte((argb >> 8) And &HFFUI),
                                  CByte(argb And &HFFUI))
        End Function

        ''' <summary>The packed value &amp;HAARRGGBB; FromARGB of it gives this colour back.</summary>
        Public Function ToARGB() As UInteger
            Return (CUInt(_A) << 24) Or (CUInt(_R) << 16) Or (CUInt(_G) << 8) Or CUInt(_B)
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is TGIS_Color Then
                Return ToARGB() = DirectCast(obj, TGIS_Color).ToARGB()
            End If
            Return False
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return ToARGB().GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return "#" & ToARGB().ToString("X8")
        End Function

        Public Shared Operator =(ByVal left As TGIS_Color, ByVal right As TGIS_Color) As Boolean
            Return left.ToARGB() = right.ToARGB()
        End Operator

        Public Shared Operator <>(ByVal left As TGIS_Color, ByVal right As TGIS_Color) As Boolean
            Return left.ToARGB() <> right.ToARGB()
        End Operator

    End Structure

End Namespace
