' Plain stand-in for the commercial GIS SDK's Windows Forms map controls (no rendering): each is an
' ordinary Control that keeps the display settings the program gives it and paints only its
' background.

Imports System.Drawing
Imports System.Windows.Forms

Namespace TatukGIS.NDK.WinForms

    ''' <summary>
    ''' The map window. Holds the selection display settings; InvalidateWholeMap repaints it.
    ''' Transparent back colours are accepted, since settings may name a colour that is not
    ''' opaque.
    ''' </summary>
    Public Class TGIS_ViewerWnd
        Inherits Control

        Private _SelectionColor As Color = Color.Red
        Private _SelectionOutlineOnly As Boolean
        Private _SelectionTransparency As Integer = 100
        Private _SelectionWidth As Integer = 1

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw, True)
        End Sub

        ''' <summary>Colour that selected shapes are drawn in.</summary>
        Public Property SelectionColor As Color
            Get
                Return _SelectionColor
            End Get
            Set(ByVal value As Color)
                _SelectionColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>True draws only the outline of selected shapes.</summary>
        Public Property SelectionOutlineOnly As Boolean
            Get
                Return _SelectionOutlineOnly
            End Get
            Set(ByVal value As Boolean)
                _SelectionOutlineOnly = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Opacity of the selection, as a percentage.</summary>
        Public Property SelectionTransparency As Integer
            Get
                Return _SelectionTransparency
            End Get
            Set(ByVal value As Integer)
                _SelectionTransparency = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Width of the selection outline.</summary>
        Public Property SelectionWidth As Integer
            Get
                Return _SelectionWidth
            End Get
            Set(ByVal value As Integer)
                _SelectionWidth = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Repaints the whole map window.</summary>
        Public Sub InvalidateWholeMap()
            Invalidate()
        End Sub

    End Class

    ''' <summary>The north-arrow (compass rose) control.</summary>
    Public Class TGIS_ControlNorthArrow
        Inherits Control

        Private _Color1 As Color = Color.Black
        Private _Color2 As Color = Color.Black
        Private _Style As Integer
        Private _Transparent As Boolean

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw, True)
        End Sub

        ''' <summary>Fill colour of the arrow.</summary>
        Public Property Color1 As Color
            Get
                Return _Color1
            End Get
            Set(ByVal value As Color)
                _Color1 = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Border colour of the arrow.</summary>
        Public Property Color2 As Color
            Get
                Return _Color2
            End Get
            Set(ByVal value As Color)
                _Color2 = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Number of the arrow design.</summary>
        Public Property Style As Integer
            Get
                Return _Style
            End Get
            Set(ByVal value As Integer)
                _Style = value
                Invalidate()
            End Set
        End Property

        ''' <summary>True shows the parent's back colour instead of this control's.</summary>
        Public Property Transparent As Boolean
            Get
                Return _Transparent
            End Get
            Set(ByVal value As Boolean)
                _Transparent = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
            If _Transparent AndAlso Parent IsNot Nothing Then
                pevent.Graphics.Clear(Parent.BackColor)
            Else
                MyBase.OnPaintBackground(pevent)
            End If
        End Sub

    End Class

    ''' <summary>The scale-bar control.</summary>
    Public Class TGIS_ControlScale
        Inherits Control

        Private _DividerColor1 As Color = Color.Black
        Private _DividerColor2 As Color = Color.White
        Private _Transparent As Boolean

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw, True)
        End Sub

        ''' <summary>Colour of the odd divisions of the bar.</summary>
        Public Property DividerColor1 As Color
            Get
                Return _DividerColor1
            End Get
            Set(ByVal value As Color)
                _DividerColor1 = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Colour of the even divisions of the bar.</summary>
        Public Property DividerColor2 As Color
            Get
                Return _DividerColor2
            End Get
            Set(ByVal value As Color)
                _DividerColor2 = value
                Invalidate()
            End Set
        End Property

        ''' <summary>True shows the parent's back colour instead of this control's.</summary>
        Public Property Transparent As Boolean
            Get
                Return _Transparent
            End Get
            Set(ByVal value As Boolean)
                _Transparent = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
            If _Transparent AndAlso Parent IsNot Nothing Then
                pevent.Graphics.Clear(Parent.BackColor)
            Else
                MyBase.OnPaintBackground(pevent)
            End If
        End Sub

    End Class

End Namespace
