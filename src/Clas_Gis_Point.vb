' Public fields that describe one drawn GIS element: a TatukGIS point plus a second pair of
' points, a text and its angle, a symbol file name, a color, and pen and brush styles. It also
' carries Double and String id fields and a Clas_Layer_Dsh reference. It has no methods, so
' callers fill and read every field directly.
Imports Falcon_Sup

Public Class Clas_Gis_Point

    ''' <summary>
    ''' id is a Double, like the other id_ fields below; only the two layer ids are Integer.
    ''' </summary>
    Public id As Double
    Public index As Integer
    Public id_cnf_layer As Integer
    Public id_cnf_layer_rules As Integer
    Public table As String
    Public point As TatukGIS.NDK.TGIS_Point
    Public texto As String
    Public arq_simbologia As String
    Public angle As Double
    Public texto_angle As Double
    Public point_color As TatukGIS.NDK.TGIS_Color

    Public id_substation As Double
    Public id_feeder As Double
    Public id_unity_disconnector As Double
    Public in_unity_disconnector As String
    Public id_unity_transformer As Double
    Public in_unity_transformer As String

    Public point_1 As TatukGIS.NDK.TGIS_Point
    Public point_2 As TatukGIS.NDK.TGIS_Point

    Public style As TatukGIS.NDK.TGIS_PenStyle
    Public outlinepattern As TatukGIS.NDK.TGIS_BrushStyle
    Public outlinestyle As TatukGIS.NDK.TGIS_PenStyle
    Public pattern As TatukGIS.NDK.TGIS_BrushStyle

    Public cls_layer_dsh As Clas_Layer_Dsh


End Class
