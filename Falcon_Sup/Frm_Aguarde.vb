''' <summary>
''' Small modeless window asking the user to wait: the caller shows it with Show(owner) before a
''' long load and closes it with Close() when the load ends (on every path). It paints itself as
''' soon as it becomes visible, because the caller keeps the message loop busy meanwhile.
''' </summary>
Public Class Frm_Aguarde
    Inherits Form

    Private ReadOnly lbl_Message As New Label

    Public Sub New()
        Me.New("Aguarde...")
    End Sub

    Public Sub New(ByVal Message As String)
        Name = "Frm_Aguarde"
        Text = "Aguarde"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ControlBox = False
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(380, 70)
        UseWaitCursor = True

        lbl_Message.Name = "lbl_Message"
        lbl_Message.Dock = DockStyle.Fill
        lbl_Message.TextAlign = ContentAlignment.MiddleCenter
        lbl_Message.Font = New Font(Font, FontStyle.Bold)
        Controls.Add(lbl_Message)

        Me.Message = Message
    End Sub

    ''' <summary>The text shown; it can be changed while the window is open.</summary>
    Public Property Message As String
        Get
            Return lbl_Message.Text
        End Get
        Set(ByVal Value As String)
            lbl_Message.Text = If(Value, "")
            If Visible Then lbl_Message.Refresh()
        End Set
    End Property

    ''' <summary>Stands over the middle of the owner form, when there is one.</summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Owner IsNot Nothing AndAlso Owner.Visible Then
            StartPosition = FormStartPosition.Manual
            Location = New Point(Owner.Left + (Owner.Width - Width) \ 2, Owner.Top + (Owner.Height - Height) \ 2)
        End If
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then Refresh()
    End Sub

End Class
