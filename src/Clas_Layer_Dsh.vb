' Stores one styling and visibility record for each pair of layer and rule identifiers, and offers
' shared functions that each read one field of such a record from the collection
' Clas_Objetos.Layer_Dsh. Every function takes the same path: it checks that the collection exists
' and has items, takes the first entry whose Id_Cnf_Layer and Id_Cnf_Layer_Rules both equal the
' arguments, and returns the requested field. When no record is available, the functions fall back
' to the default of their return type, to String.Empty, or to a new TGIS_Color. As a result,
' callers cannot tell a missing record from one that stores that default. The collection must be
' filled before these functions return anything but fallbacks, and each call scans it again from
' the start.
Imports TatukGIS.NDK
''' <summary>
''' Instances only carry data and validate nothing, so any property may hold any value its type
''' allows, including Nothing for the String properties.
''' </summary>
Public Class Clas_Layer_Dsh

#Region "Propiedades"


    ''' <summary>
    ''' The lookup functions never consult Id; they match only on Id_Cnf_Layer and
    ''' Id_Cnf_Layer_Rules.
    ''' </summary>
    Public Property Id As Integer

    ''' <summary>
    ''' This is the first half of the key that every Get_Layer_Dsh_ function matches on; if several
    ''' records share both key values, only the earliest one in collection order is ever read.
    ''' </summary>
    Public Property Id_Cnf_Layer As Integer

    Public Property Ds_Cnf_Layer As String

    ''' <summary>
    ''' This is the second half of the lookup key; a record is found only when this value and
    ''' Id_Cnf_Layer both equal the arguments.
    ''' </summary>
    Public Property Id_Cnf_Layer_Rules As Integer

    Public Property Ds_Cnf_Layer_Rules As String

    ''' <summary>
    ''' MinScale and MaxScale are stored as given, and nothing in this class checks that one is
    ''' below the other.
    ''' </summary>
    Public Property MinScale As Double

    Public Property MaxScale As Double

    Public Property MinZoom As Double

    Public Property MaxZoom As Double

    ''' <summary>
    ''' Visible is a separate flag from Lb_Visible, and each has its own getter, so a record can
    ''' hide labels while the layer stays visible, or the reverse.
    ''' </summary>
    Public Property Visible As Boolean

    ''' <summary>
    ''' The Ln_ properties use the TatukGIS color, pen and brush types, so their getters return
    ''' library values that can be passed straight to that library.
    ''' </summary>
    Public Property Ln_Color As TGIS_Color

    Public Property Ln_SmartSize As Integer

    Public Property Ln_Width As Integer

    Public Property Ln_Style As TGIS_PenStyle

    Public Property Ln_Pattern As TGIS_BrushStyle

    Public Property Ln_OutlineColor As TGIS_Color

    Public Property Ln_OutlinePattern As TGIS_BrushStyle

    Public Property Ln_OutlineStyle As TGIS_PenStyle

    Public Property Mk_OutlineWidth As Integer

    Public Property Mk_Color As TGIS_Color

    Public Property Mk_OutlineColor As TGIS_Color

    Public Property Mk_Size As Integer

    Public Property Lb_Position As TGIS_LabelPosition

    Public Property Lb_Font_Size As Integer

    ''' <summary>
    ''' When a record is found, its getter returns this value unchanged, so a record whose
    ''' Lb_Font_Name is Nothing yields Nothing, not String.Empty.
    ''' </summary>
    Public Property Lb_Font_Name As String

    Public Property Lb_FontColor As TGIS_Color

    Public Property Lb_Alignment As TGIS_LabelAlignment

    Public Property Lb_Color As TGIS_Color

    Public Property Lb_OutlineColor As TGIS_Color

    Public Property Lb_OutlineStyle As TGIS_PenStyle

    Public Property Lb_Allocator As Boolean

    Public Property Lb_Field As String

    Public Property Lb_Visible As Boolean

#End Region

#Region "Funciones"

    ''' <summary>
    ''' This returns the MinScale of the first matching record, or 0. For example, if the collection
    ''' holds (5, 1, MinScale 2000) followed by (5, 1, MinScale 500), then calling with (5, 1) gives
    ''' 2000 because FirstOrDefault stops at the first match, and calling with (5, 2) gives 0.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_MinScale(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Double

        Dim Valor As Double = 0

        ' The null test keeps the lookup from throwing when the collection was never assigned; the
        ' Count test only skips a search that would find nothing anyway.
        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            ' Both comparisons are joined with And, so both are evaluated for every entry; for
            ' plain integer comparisons the result is the same as with AndAlso.
            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            ' Here Nothing is converted to Double and becomes 0.0, so a missing match gives the
            ' same result as an empty collection and as a stored 0.
            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.MinScale, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the MaxScale of the first matching record, or 0 when there is none. A caller
    ''' that treats the result as an upper limit therefore gets 0 for any layer and rule pair
    ''' without a record.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_MaxScale(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Double

        Dim Valor As Double = 0

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.MaxScale, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the MinZoom of the first record matching both ids. Nothing in the fallback
    ''' becomes 0, the same value the declaration starts with.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_MinZoom(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Double

        Dim Valor As Double = 0

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.MinZoom, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the MaxZoom of the first matching record; an absent record and a stored MaxZoom
    ''' of 0 produce the same result.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_MaxZoom(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Double

        Dim Valor As Double = 0

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.MaxZoom, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' Nothing converts to False here, so a pair without a record reads as not visible, exactly as
    ''' if the record stored False.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Visible(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Boolean

        Dim Valor As Boolean = False

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Visible, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' Valor has no initializer. If the collection is Nothing or empty, the function returns the
    ''' default of TGIS_Color; if the collection has items but none match, it returns New TGIS_Color
    ''' instead.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Ln_Color(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_Color

        Dim Valor As TGIS_Color

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            ' New TGIS_Color is used as the no-match fallback here, while the enum and number
            ' getters use Nothing.
            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Ln_Color, New TGIS_Color)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Ln_SmartSize of the first matching record, or 0 when the collection is
    ''' empty or has no match.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Ln_SmartSize(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Integer

        Dim Valor As Integer = 0

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Ln_SmartSize, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Ln_Width of the first matching record. The fallback of 0 gives a caller no
    ''' way to distinguish a missing record from a stored width of 0.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Ln_Width(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Integer

        Dim Valor As Integer = 0

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Ln_Width, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' Valor starts at the default of TGIS_PenStyle, and the no-match branch converts Nothing to
    ''' that same default, so both fallback paths return one value.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Ln_Style(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_PenStyle

        Dim Valor As TGIS_PenStyle

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Ln_Style, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Ln_Pattern of the first matching record; without a record, both fallback
    ''' paths give the default of TGIS_BrushStyle.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Ln_Pattern(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_BrushStyle

        Dim Valor As TGIS_BrushStyle

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Ln_Pattern, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This follows the Ln_Color getter: the default of TGIS_Color when the collection is empty or
    ''' Nothing, and New TGIS_Color when it has items but no match.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Ln_OutlineColor(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_Color

        Dim Valor As TGIS_Color

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Ln_OutlineColor, New TGIS_Color)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Ln_OutlinePattern of the first matching record, falling back to the default
    ''' of TGIS_BrushStyle through Nothing.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Ln_OutlinePattern(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_BrushStyle

        Dim Valor As TGIS_BrushStyle

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Ln_OutlinePattern, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Ln_OutlineStyle of the first record matching both ids, falling back to the
    ''' default of TGIS_PenStyle on either miss.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Ln_OutlineStyle(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_PenStyle

        Dim Valor As TGIS_PenStyle

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Ln_OutlineStyle, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Mk_OutlineWidth of the first matching record, or 0 when the collection is
    ''' empty or holds no entry for the pair.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Mk_OutlineWidth(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Integer

        Dim Valor As Integer = 0

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Mk_OutlineWidth, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' Like the other color getters, this one has two fallbacks: the declared default of TGIS_Color
    ''' for an empty collection and New TGIS_Color for a non-empty collection without a match.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Mk_Color(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_Color

        Dim Valor As TGIS_Color

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Mk_Color, New TGIS_Color)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Mk_OutlineColor of the first matching record, with the same two color
    ''' fallbacks as Mk_Color.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Mk_OutlineColor(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_Color

        Dim Valor As TGIS_Color

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Mk_OutlineColor, New TGIS_Color)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Mk_Size of the first matching record. A missing record yields 0, which
    ''' callers receive as a real size.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Mk_Size(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Integer

        Dim Valor As Integer = 0

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Mk_Size, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Lb_Position of the first matching record; Nothing converts to the default
    ''' of TGIS_LabelPosition, which is also the value of the unassigned Valor.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_Position(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_LabelPosition

        Dim Valor As TGIS_LabelPosition

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_Position, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Lb_Font_Size of the first matching record, or 0 when there is none.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_Font_Size(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Integer

        Dim Valor As Integer = 0

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_Font_Size, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' Both fallback paths give String.Empty, but a matching record whose Lb_Font_Name is Nothing
    ''' is returned as Nothing, so callers should handle both.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_Font_Name(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As String

        Dim Valor As String = String.Empty

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_Font_Name, String.Empty)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Lb_FontColor of the first matching record, with the declared default of
    ''' TGIS_Color for an empty collection and New TGIS_Color when nothing matches.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_FontColor(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_Color

        Dim Valor As TGIS_Color

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_FontColor, New TGIS_Color)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Lb_Alignment of the first matching record; without a record, the result is
    ''' the default of TGIS_LabelAlignment.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_Alignment(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_LabelAlignment

        Dim Valor As TGIS_LabelAlignment

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_Alignment, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Lb_Color of the first matching record, with the same two color fallbacks as
    ''' the other TGIS_Color getters.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_Color(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_Color

        Dim Valor As TGIS_Color

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_Color, New TGIS_Color)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Lb_OutlineColor of the first record matching both ids, using the same
    ''' empty-collection and no-match fallbacks as Lb_Color.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_OutlineColor(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_Color

        Dim Valor As TGIS_Color

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_OutlineColor, New TGIS_Color)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Lb_OutlineStyle of the first matching record, or the default of
    ''' TGIS_PenStyle on either miss.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_OutlineStyle(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As TGIS_PenStyle

        Dim Valor As TGIS_PenStyle

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_OutlineStyle, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' Nothing becomes False here, so a pair without a record reads as having Lb_Allocator off.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_Allocator(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Boolean

        Dim Valor As Boolean = False

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_Allocator, Nothing)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' String.Empty is returned when there is no record, but a found record passes its Lb_Field
    ''' through unchanged, even if it is Nothing.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_Field(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As String

        Dim Valor As String = String.Empty

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_Field, String.Empty)

        End If

        Return Valor

    End Function

    ''' <summary>
    ''' This returns the Lb_Visible of the first matching record. A missing record gives False, so
    ''' its labels read as hidden, independently of what the Visible getter returns.
    ''' </summary>
    Public Shared Function Get_Layer_Dsh_Lb_Visible(ByVal Id_Cnf_Layer As Integer, ByVal Id_Cnf_Layer_Rules As Integer) As Boolean

        Dim Valor As Boolean = False

        If Clas_Objetos.Layer_Dsh IsNot Nothing AndAlso Clas_Objetos.Layer_Dsh.Count > 0 Then

            Dim Fn_layer_Dsh As Clas_Layer_Dsh = Clas_Objetos.Layer_Dsh.FirstOrDefault(Function(fn_layer) fn_layer.Id_Cnf_Layer = Id_Cnf_Layer And fn_layer.Id_Cnf_Layer_Rules = Id_Cnf_Layer_Rules)

            Valor = If(Fn_layer_Dsh IsNot Nothing, Fn_layer_Dsh.Lb_Visible, Nothing)

        End If

        Return Valor

    End Function

#End Region

End Class
