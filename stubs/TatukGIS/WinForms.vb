' Plain stand-in for the commercial GIS SDK's Windows Forms map controls (no rendering): each is an
' ordinary Control that keeps the display settings the program gives it and paints only its
' background.

Imports System.Drawing
Imports System.Windows.Forms

Namespace TatukGIS.NDK.WinForms

    ''' <summary>
    ''' A map control: accepts transparent back colours (settings may name a colour that is not
    ''' opaque) and, when Transparent, shows its parent's back colour.
    ''' </summary>
    Public MustInherit Class TGIS_Control
        Inherits Control

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Transparent As Boolean

        Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
            If Transparent AndAlso Parent IsNot Nothing Then
                pevent.Graphics.Clear(Parent.BackColor)
            Else
                MyBase.OnPaintBackground(pevent)
            End If
        End Sub

    End Class

    ''' <summary>The map window, holding the selection display settings.</summary>
    Public Class TGIS_ViewerWnd
        Inherits TGIS_Control

        Public Property SelectionColor As Color = Color.Red
        Public Property SelectionOutlineOnly As Boolean
        Public Property SelectionTransparency As Integer = 100
        Public Property SelectionWidth As Integer = 1

        ''' <summary>Repaints the whole map.</summary>
        Public Sub InvalidateWholeMap()
            Invalidate()
        End Sub

    End Class

    ''' <summary>The north-arrow control: fill and outline colours and the number of the arrow design.</summary>
    Public Class TGIS_ControlNorthArrow
        Inherits TGIS_Control

        Public Property Color1 As Color = Color.Black
        Public Property Color2 As Color = Color.White
        Public Property Style As Integer
    End Class

    ''' <summary>The scale-bar control: the colours of its alternating divisions.</summary>
    Public Class TGIS_ControlScale
        Inherits TGIS_Control

        Public Property DividerColor1 As Color = Color.Black
        Public Property DividerColor2 As Color = Color.White
    End Class

End Namespace
