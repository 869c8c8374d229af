''' <summary>
''' Answers the dialogs a job opens (message boxes, search windows) as a person would: a WinForms
''' timer, running inside the dialog's own message loop, hands each new form to the answer
''' given, then closes it (a modal one with DialogResult.OK).
''' </summary>
Public Module Ui

    ''' <summary>Title and texts of each form answered by the last Run_Answering.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Sub Run_Answering(ByVal Action As Action, Optional ByVal Answer As Action(Of Form) = Nothing)
        Dim Before As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        ' Ticks each form has been seen open: an answer that throws (the dialog not ready yet) is
        ' tried again on the next tick, and a form still open long after its answer is closed, so
        ' that no test waits on a dialog for ever.
        Dim Ticks As New Dictionary(Of Form, Integer)
        Dim Answered As New HashSet(Of Form)
        Messages.Clear()
        Using Timer As New Timer With {.Interval = 100}
            AddHandler Timer.Tick,
                Sub()
                    For Each Open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Before.Contains(Open) OrElse Open.IsDisposed OrElse Not Open.Visible Then Continue For
                        Dim Seen As Integer = 0
                        If Not Ticks.TryGetValue(Open, Seen) Then Messages.Add(Open.Text & ": " & Form_Text(Open))
                        Ticks(Open) = Seen + 1
                        If Answered.Contains(Open) Then
                            If Seen > 50 Then Open.Close()
                            Continue For
                        End If
                        Try
                            If Answer IsNot Nothing Then Answer(Open)
                        Catch ex As Exception
                            If Seen < 20 Then Continue For
                            Messages.Add("Unanswered " & Open.Text & ": " & ex.Message)
                        End Try
                        Answered.Add(Open)
                        If Not Open.IsDisposed AndAlso Open.Visible Then
                            If Open.Modal Then Open.DialogResult = DialogResult.OK Else Open.Close()
                        End If
                    Next
                End Sub
            Timer.Start()
            Action()
            Timer.Stop()
        End Using
    End Sub

    ''' <summary>A grid with the named columns and one row; cells not given hold "".</summary>
    Public Function Grid(ByVal Columns As String(), ParamArray Values As Object()) As DataGridView
        Dim G As New DataGridView With {.AllowUserToAddRows = False}
        For Each C As String In Columns : G.Columns.Add(C, C) : Next
        If Values.Length > 0 Then
            Dim Row(Columns.Length - 1) As Object
            For I As Integer = 0 To Row.Length - 1 : Row(I) = "" : Next
            For I As Integer = 0 To Values.Length - 2 Step 2
                Row(Array.IndexOf(Columns, CStr(Values(I)))) = Values(I + 1)
            Next
            G.Rows.Add(Row)
        End If
        Return G
    End Function

    ''' <summary>A form holding a TextBox for each name, as the forms the jobs read.</summary>
    Public Function Form_With(ParamArray Names As String()) As Form
        Dim F As New Form
        For Each N As String In Names : F.Controls.Add(New TextBox With {.Name = N}) : Next
        Return F
    End Function

    ''' <summary>The text of the named control, at any depth.</summary>
    Public Function Text_Of(ByVal Owner As Control, ByVal Name As String) As String
        Return Owner.Controls.Find(Name, True)(0).Text
    End Function

    ''' <summary>The texts a form shows: its controls', and the text fields of a message box that paints its own text.</summary>
    Private Function Form_Text(ByVal Open As Form) As String
        Dim Texts As New List(Of String)(Open.Controls.Cast(Of Control)().Select(Function(C) C.Text))
        For Each Field As Reflection.FieldInfo In Open.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If Field.FieldType Is GetType(String) Then Texts.Add(CStr(Field.GetValue(Open)))
        Next
        Return String.Join(" ", Texts)
    End Function

End Module
