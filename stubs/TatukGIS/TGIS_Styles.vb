' Plain stand-in for the commercial GIS SDK's drawing-style enumerations (no rendering). The
' member names are what the style combos list and what the layer settings store as text.

Namespace TatukGIS.NDK

    ''' <summary>How a line or outline is stroked.</summary>
    Public Enum TGIS_PenStyle
        Solid = 0
        Dash = 1
        Dot = 2
        DashDot = 3
        DashDotDot = 4
        ''' <summary>No line is drawn.</summary>
        Clear = 5
    End Enum

    ''' <summary>How an area is filled.</summary>
    Public Enum TGIS_BrushStyle
        Solid = 0
        ''' <summary>No fill.</summary>
        Clear = 1
        Horizontal = 2
        Vertical = 3
        FDiagonal = 4
        BDiagonal = 5
        Cross = 6
        DiagCross = 7
    End Enum

    ''' <summary>Where a label sits relative to its feature.</summary>
    Public Enum TGIS_LabelPosition
        ''' <summary>Along the feature's line.</summary>
        Flow = 0
        UpRight = 1
        UpCenter = 2
        UpLeft = 3
        MiddleRight = 4
        MiddleCenter = 5
        MiddleLeft = 6
        DownRight = 7
        DownCenter = 8
        DownLeft = 9
    End Enum

    ''' <summary>How the lines of a label's text are aligned.</summary>
    Public Enum TGIS_LabelAlignment
        LeftJustify = 0
        Center = 1
        RightJustify = 2
        ''' <summary>Text follows the feature's line.</summary>
        Follow = 3
        ''' <summary>The text is kept on one line.</summary>
        [Single] = 4
    End Enum

End Namespace
