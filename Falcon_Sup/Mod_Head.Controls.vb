Imports System.Globalization

''' <summary>What the registration forms do to their controls: clearing, number formats, progress and status labels, images.</summary>
Partial Public Module Mod_Head

    ''' <summary>
    ''' Empties the data controls under Owner, at any depth: text boxes, masked boxes, combos (no
    ''' item selected), check boxes (unchecked), date pickers (now), numeric boxes (their minimum)
    ''' and the picture boxes of image columns (Pbx_/Pcbx_). Labels, buttons and grids stay.
    ''' </summary>
    Public Sub Form_Clear(ByVal Owner As Control)
        If Owner Is Nothing Then Return
        For Each Item As Control In Owner.Controls
            If TypeOf Item Is TextBox Then
                CType(Item, TextBox).Clear()
            ElseIf TypeOf Item Is MaskedTextBox Then
                CType(Item, MaskedTextBox).Clear()
            ElseIf TypeOf Item Is ComboBox Then
                Dim Combo As ComboBox = CType(Item, ComboBox)
                Combo.SelectedIndex = -1
                If Combo.DropDownStyle <> ComboBoxStyle.DropDownList Then Combo.Text = ""
            ElseIf TypeOf Item Is CheckBox Then
                CType(Item, CheckBox).Checked = False
            ElseIf TypeOf Item Is DateTimePicker Then
                Dim Picker As DateTimePicker = CType(Item, DateTimePicker)
                Picker.Value = If(Now < Picker.MinDate, Picker.MinDate, If(Now > Picker.MaxDate, Picker.MaxDate, Now))
            ElseIf TypeOf Item Is NumericUpDown Then
                CType(Item, NumericUpDown).Value = CType(Item, NumericUpDown).Minimum
            ElseIf TypeOf Item Is PictureBox Then
                Dim Name As String = Item.Name.ToLower
                If Name.StartsWith("pbx_") OrElse Name.StartsWith("pcbx_") Then CType(Item, PictureBox).Image = Nothing
            End If
            If Item.HasChildren AndAlso Not TypeOf Item Is DataGridView Then Form_Clear(Item)
        Next
    End Sub

    ''' <summary>
    ''' Shows the number in the box with the decimal places kept in its Tag as "precision;scale"
    ''' (see Set_Format_Field_Decimal), grouped in the current culture. Text that is no number,
    ''' and boxes without such a Tag, stay as they are.
    ''' </summary>
    Public Sub Format_Number_Tag(ByVal Box As TextBox)
        If Box Is Nothing OrElse Box.Tag Is Nothing Then Return
        Dim Parts() As String = Box.Tag.ToString.Split(";"c)
        Dim Scale As Integer
        If Parts.Length < 2 OrElse Not Integer.TryParse(Parts(1).Trim, Scale) OrElse Scale < 0 Then Return
        If Not IsNumeric(Box.Text) Then Return
        Box.Text = CDbl(Box.Text).ToString("N" & Scale, CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Drives a status-strip progress bar: Step 0 starts a run of Total items, any other Step
    ''' advances by that many. The percentage and "done of total" labels follow when given.
    ''' </summary>
    Public Sub Progress_Bars(ByRef Progress_Bar As ToolStripProgressBar, ByRef Label_Percentage As ToolStripStatusLabel, ByRef Label_Information As ToolStripStatusLabel,
                             ByVal [Step] As Integer, ByVal Total As Long)
        If Progress_Bar Is Nothing Then Return
        Dim Before As Integer = Percentage_Of(Progress_Bar)
        If [Step] = 0 Then
            Progress_Bar.Minimum = 0
            Progress_Bar.Maximum = CInt(Math.Max(0, Math.Min(Total, Integer.MaxValue)))
            Progress_Bar.Value = 0
            Progress_Bar.Visible = True
        Else
            Progress_Bar.Value = Math.Max(Progress_Bar.Minimum, Math.Min(Progress_Bar.Maximum, Progress_Bar.Value + [Step]))
        End If
        Dim After As Integer = Percentage_Of(Progress_Bar)
        If Label_Percentage IsNot Nothing Then Label_Percentage.Text = After & "%"
        If Label_Information IsNot Nothing Then Label_Information.Text = Progress_Bar.Value & " de " & Progress_Bar.Maximum
        If ([Step] = 0 OrElse After <> Before) AndAlso Progress_Bar.Owner IsNot Nothing Then Progress_Bar.Owner.Update()
    End Sub

    Private Function Percentage_Of(ByVal Progress_Bar As ToolStripProgressBar) As Integer
        If Progress_Bar.Maximum <= 0 Then Return 0
        Return CInt(CLng(Progress_Bar.Value) * 100 \ Progress_Bar.Maximum)
    End Function

    ''' <summary>
    ''' Writes who last moved the record the recordset stands on (its `ds_usuario`, see
    ''' Set_User_Table_Name) into the label, making the label when it is Nothing.
    ''' </summary>
    Public Sub User_Last_Movement_ToolStripStatusLabel(ByRef Label As ToolStripStatusLabel, ByVal Recordset As ADODB.Recordset)
        If Label Is Nothing Then Label = New ToolStripStatusLabel
        Dim User_Name As String = ""
        If Recordset IsNot Nothing AndAlso Recordset.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not Recordset.EOF Then
            For i As Integer = 0 To Recordset.Fields.Count - 1
                If String.Equals(Recordset.Fields(i).Name, "ds_usuario", StringComparison.OrdinalIgnoreCase) Then
                    If Not IsDBNull(Recordset.Fields(i).Value) Then User_Name = CStr(Recordset.Fields(i).Value).Trim
                    Exit For
                End If
            Next
        End If
        Label.Text = "Último movimento: " & If(User_Name = "", "-", User_Name)
    End Sub

    ''' <summary>
    ''' The picture kept in the field of the recordset's current row, copied so that it outlives
    ''' the bytes; a blank 16 x 16 picture when the field is empty or holds no picture.
    ''' </summary>
    Public Function Get_ImageList_Stream(ByVal Recordset As ADODB.Recordset, ByVal Field As String) As Image
        Dim Picture As Image = Mod_Hand.Picture_Of(TryCast(Recordset.Fields(Field.Replace("`", "")).Value, Byte()))
        If Picture IsNot Nothing Then Return Picture
        Return New Bitmap(16, 16)
    End Function

End Module
