''' <summary>
''' Lets the user resize a WinForms control by dragging its edges, by handling the control's mouse
''' events through a WithEvents field. MouseMove does all the work: it first paints a fuchsia band
''' on the edge found by an earlier move. Then, while the left button is held, it resizes along that
''' edge; otherwise it tests the pointer position to pick the cursor and the edge. MouseDown and
''' MouseUp only toggle the drag flag, and MouseLeave clears the edge and repaints.
''' </summary>
Public Class Clas_Resizeable_Control
    ''' <summary>
    ''' Set only in the non-dragging branch of MouseMove, so once the button is down the same edge
    ''' keeps resizing even if the pointer leaves the band.
    ''' </summary>
    Private Enum_Edge As Edge_Enumerator = Edge_Enumerator.None
    ''' <summary>
    ''' Lets the None case erase a highlight with a single Refresh instead of repainting on every
    ''' move.
    ''' </summary>
    Private ibln_Outline_Drawn As Boolean = False
    Private ibln_Mouse_Down As Boolean = False

    ''' <summary>
    ''' Thickness in pixels of each edge band; the top-left corner zone is four times this, 16 by
    ''' 16.
    ''' </summary>
    Private ReadOnly iint_Width As Integer = 4

    Private WithEvents Ctrl_Owner_Parent As Control

    ''' <summary>
    ''' Storing the control is enough to attach all the Handles handlers below, so no extra wiring
    ''' call is needed.
    ''' </summary>
    Public Sub New(ByRef Control_Owner As Control)
        Ctrl_Owner_Parent = Control_Owner
    End Sub

    ' Mouse Button down
    Private Sub Ctrl_Owner_Parent_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Ctrl_Owner_Parent.MouseDown
        ' Only the left button starts a drag; other buttons leave the flag as it was.
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                ibln_Mouse_Down = True

        End Select

    End Sub

    ' Mouse button up
    Private Sub Ctrl_Owner_Parent_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Ctrl_Owner_Parent.MouseUp
        ' Releasing any button ends the drag.
        ibln_Mouse_Down = False

    End Sub

    ' Mouse Leave. Reset the border
    Private Sub Ctrl_Owner_Parent_MouseLeave(sender As Object, e As System.EventArgs) Handles Ctrl_Owner_Parent.MouseLeave
        Dim ctrl_sender As Control = sender

        Enum_Edge = Edge_Enumerator.None
        ' Repaints the control, wiping the band drawn through CreateGraphics, which does not
        ' persist. The outline flag stays True, so the next move with no edge refreshes once more.
        ctrl_sender.Refresh()

    End Sub

    ' Mouse move
    Private Sub Ctrl_Owner_Parent_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Ctrl_Owner_Parent.MouseMove
        Dim Ctrl_Sender As Control = sender
        ' Drawing on this surface is lost at the next repaint; it is disposed after the highlight
        ' step.
        Dim graph As Graphics = Ctrl_Sender.CreateGraphics ' Create our graphic

        ' If the pointer is over a sizing point
        ' draw the outline
        Select Case Enum_Edge
            Case Edge_Enumerator.TopLeft

                ' Marks the 16 by 16 corner square that the TopLeft hit test uses.
                graph.FillRectangle(Brushes.Fuchsia, 0, 0, iint_Width * 4, iint_Width * 4)
                ibln_Outline_Drawn = True
            Case Edge_Enumerator.Left

                graph.FillRectangle(Brushes.Fuchsia, 0, 0, iint_Width, Ctrl_Sender.Height)
                ibln_Outline_Drawn = True
            Case Edge_Enumerator.Right

                ' The band starts 4 px from the right edge; the part that extends past the
                ' control's width is clipped.
                graph.FillRectangle(Brushes.Fuchsia, Ctrl_Sender.Width - iint_Width, _
                                            0, _
                                            Ctrl_Sender.Width, _
                                            Ctrl_Sender.Height _
                                           )
                ibln_Outline_Drawn = True
            Case Edge_Enumerator.Top

                graph.FillRectangle(Brushes.Fuchsia, _
                             0, 0, _
                             Ctrl_Sender.Width, iint_Width _
                             )
                ibln_Outline_Drawn = True
            Case Edge_Enumerator.Bottom

                graph.FillRectangle(Brushes.Fuchsia, _
                             0, Ctrl_Sender.Height - iint_Width, _
                             Ctrl_Sender.Width, iint_Width _
                             )
                ibln_Outline_Drawn = True
            Case Edge_Enumerator.None
                ' Refreshes only when a band was painted, then clears the flag so later moves skip
                ' the repaint.
                If ibln_Outline_Drawn = True Then
                    Ctrl_Sender.Refresh()
                    ibln_Outline_Drawn = False
                End If
        End Select
        graph.Dispose()

        ' If mouse button down AND on edge
        ' size the control
        If ibln_Mouse_Down = True And Enum_Edge <> Edge_Enumerator.None Then
            Ctrl_Sender.SuspendLayout()

            Select Case Enum_Edge
                ' The control moves so its corner follows the pointer, and its size does not
                ' change.
                Case Edge_Enumerator.TopLeft
                    ' Move the top left
                    ' The SetBounds moves the object using left-top
                    Ctrl_Sender.SetBounds(Ctrl_Sender.Left + e.X, Ctrl_Sender.Top + e.Y, _
                                          Ctrl_Sender.Width, Ctrl_Sender.Height _
                                          )

                ' For example, with Left 100, Width 200 and e.X -10, the result is Left 90 and
                ' Width 210, so the right edge stays put.
                Case Edge_Enumerator.Left
                    ' Move the left
                    ' The SetBounds moves the object using left-top
                    ' Set a new width at the same time.
                    Ctrl_Sender.SetBounds(Ctrl_Sender.Left + e.X, Ctrl_Sender.Top, _
                                          Ctrl_Sender.Width - e.X, Ctrl_Sender.Height _
                                          )
                Case Edge_Enumerator.Right
                    '   Widen right using the SetBounds to keep the same left
                    Ctrl_Sender.SetBounds(Ctrl_Sender.Left, Ctrl_Sender.Top, _
                                          Ctrl_Sender.Width - (Ctrl_Sender.Width - e.X), Ctrl_Sender.Height _
                                          )
                Case Edge_Enumerator.Top
                    '   Move the top up
                    '   Change the height at the same time to exactly the same
                    Ctrl_Sender.SetBounds(Ctrl_Sender.Left, Ctrl_Sender.Top + e.Y, _
                                          Ctrl_Sender.Width, Ctrl_Sender.Height - e.Y _
                                          )
                Case Edge_Enumerator.Bottom
                    '   Deepen using the SetBounds
                    '       setting the top to current top only
                    Ctrl_Sender.SetBounds(Ctrl_Sender.Left, Ctrl_Sender.Top, _
                                          Ctrl_Sender.Width, Ctrl_Sender.Height - (Ctrl_Sender.Height - e.Y) _
                                          )
            End Select
            Ctrl_Sender.ResumeLayout()
            ' Otherwise CHANGE THE CURSOR to show if over an edge
        Else

            ' Select Case True takes the first matching case, so the order sets priority: the
            ' corner beats left and top, and left beats right on very narrow controls.
            Select Case True
                Case e.X <= iint_Width * 4 AndAlso e.Y <= iint_Width * 4
                    Ctrl_Sender.Cursor = Cursors.SizeAll
                    Enum_Edge = Edge_Enumerator.TopLeft
                Case e.X <= iint_Width
                    Ctrl_Sender.Cursor = Cursors.VSplit
                    Enum_Edge = Edge_Enumerator.Left
                ' With Width 200 the test is e.X > 195, so columns 196 to 199 count, giving a band
                ' 4 px wide like the left one.
                Case e.X > Ctrl_Sender.Width - (iint_Width + 1)
                    Ctrl_Sender.Cursor = Cursors.VSplit
                    Enum_Edge = Edge_Enumerator.Right
                Case e.Y <= iint_Width
                    Ctrl_Sender.Cursor = Cursors.HSplit
                    Enum_Edge = Edge_Enumerator.Top
                ' Same arithmetic as the right edge: the bottom 4 rows select Bottom.
                Case e.Y > Ctrl_Sender.Height - (iint_Width + 1)
                    Ctrl_Sender.Cursor = Cursors.HSplit
                    Enum_Edge = Edge_Enumerator.Bottom
                Case Else
                    ' Away from every band, the default cursor returns and no edge is armed for a
                    ' drag.
                    Ctrl_Sender.Cursor = Cursors.Default
                    Enum_Edge = Edge_Enumerator.None
            End Select

        End If

    End Sub

    Private Enum Edge_Enumerator
        None
        Right
        Left
        Top
        Bottom
        TopLeft
    End Enum
End Class
