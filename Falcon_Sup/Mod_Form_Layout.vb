''' <summary>The layout the Falcon_Sup forms share.</summary>
Friend Module Mod_Form_Layout

    ''' <summary>Docks the bar at the bottom of its form: the status text fills it, the buttons stand at its right.</summary>
    Friend Sub Lay_Bottom_Bar(ByVal Bar As Panel, ByVal Status As Label, ByVal ParamArray Buttons() As Button)
        Status.Dock = DockStyle.Fill
        Status.TextAlign = ContentAlignment.MiddleLeft
        For Each Item As Button In Buttons
            Item.Dock = DockStyle.Right
            Item.Width = 100
        Next
        Bar.Dock = DockStyle.Bottom
        Bar.Height = 34
        Bar.Padding = New Padding(3)
        Bar.Controls.Add(Status)
        Bar.Controls.AddRange(Buttons)
    End Sub

End Module
