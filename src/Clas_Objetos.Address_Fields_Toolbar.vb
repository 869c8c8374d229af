' Helpers for a registration form's address block and its record toolbar, each taking the owning
' control and finding children by name with a recursive Controls.Find. The address cascade runs
' from uf through cidade, distrito and bairro to logradouro: a level's id gates the editing,
' navigation and clearing of the levels after it. The same level also limits how many of those ids
' go into a backtick-quoted SQL filter. The toolbar routines find ToolStripButtons by their
' caption with "&" removed and set their visibility from the Usuario flags. They then set enabled
' state from the current action and the Txt_Id value.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports GemBox.Spreadsheet 'GEMBOX
Imports System.Data
Imports System.ComponentModel


Partial Public Class Clas_Objetos
#Region "Rotina Privates"

    ''' <summary>
    ''' Navigate_Type must equal one of the six CO_Btn_ constants. The result always has four slots,
    ''' 0 to 3, in the order cidade, distrito, bairro, logradouro. A slot stays Nothing when no
    ''' Button of that name exists. When several controls share the name, the last Button found
    ''' wins.
    ''' </summary>
    Private Shared Function Get_Control_Rule_Address_Buttons(ByRef Control_Owner As Control, Navigate_Type As String) As Button()
        Dim Fields As String() = Nothing
        If Navigate_Type = CO_Btn_Search Then
            Fields = New String() {"Btn_Localiza_Cep_Cidade", "Btn_Localiza_Cep_Distrito", "Btn_Localiza_Cep_Bairro", "Btn_Localiza_Cep_Logradouro"}
        ElseIf Navigate_Type = CO_Btn_First Then
            Fields = New String() {"Btn_Reg_Pri_Cep_Cidade", "Btn_Reg_Pri_Cep_Distrito", "Btn_Reg_Pri_Cep_Bairro", "Btn_Reg_Pri_Cep_Logradouro"}
        ElseIf Navigate_Type = CO_Btn_Previous Then
            Fields = New String() {"Btn_Reg_Ant_Cep_Cidade", "Btn_Reg_Ant_Cep_Distrito", "Btn_Reg_Ant_Cep_Bairro", "Btn_Reg_Ant_Cep_Logradouro"}
        ElseIf Navigate_Type = CO_Btn_Next Then
            Fields = New String() {"Btn_Reg_Prox_Cep_Cidade", "Btn_Reg_Prox_Cep_Distrito", "Btn_Reg_Prox_Cep_Bairro", "Btn_Reg_Prox_Cep_Logradouro"}
        ElseIf Navigate_Type = CO_Btn_Last Then
            Fields = New String() {"Btn_Reg_Ult_Cep_Cidade", "Btn_Reg_Ult_Cep_Distrito", "Btn_Reg_Ult_Cep_Bairro", "Btn_Reg_Ult_Cep_Logradouro"}
        ElseIf Navigate_Type = CO_Btn_Registration Then
            Fields = New String() {"Btn_Cadastro_Cep_Cidade", "Btn_Cadastro_Cep_Distrito", "Btn_Cadastro_Cep_Bairro", "Btn_Cadastro_Cep_Logradouro"}
        End If

        Dim Controls(Fields.GetUpperBound(0)) As Button
        Dim Controls_Group As Control.ControlCollection = Control_Owner.Controls
        Dim Controls_Name As Control() = Nothing
        For i = Controls.GetLowerBound(0) To Controls.GetUpperBound(0)
            Controls_Name = Controls_Group.Find(Fields(i).ToString(), True)
            For Each Item In Controls_Name
                If TypeOf Item Is Button Then
                    Controls(i) = CType(Item, Button)
                End If
            Next
        Next

        Get_Control_Rule_Address_Buttons = Controls
    End Function

    ''' <summary>
    ''' Maps a field name to how many cascade levels below it must be reset: uf 4, cidade 3,
    ''' distrito 2, bairro 1, anything else 0. The checks run in order and the first substring match
    ''' wins.
    ''' </summary>
    Private Shared Function Get_Criterion_Clear_Address(ByRef Value As String) As Integer
        Dim Value_Out As Integer = 0
        If Value.ToLower().Contains("cep_uf") Then
            Value_Out = 4
        ElseIf Value.ToString.ToLower().Contains("cep_cidade") Then
            Value_Out = 3
        ElseIf Value.ToString.ToLower().Contains("cep_distrito") Then
            Value_Out = 2
        ElseIf Value.ToString.ToLower.Contains("cep_bairro") Then
            Value_Out = 1
        End If

        Get_Criterion_Clear_Address = Value_Out
    End Function

    ''' <summary>
    ''' Maps a field name to how many levels above it belong in a filter: uf 0, cidade 1, distrito
    ''' 2, bairro 3. A name matching none of these gets 4, which makes Get_Criterion_Query_Address
    ''' include every level.
    ''' </summary>
    Private Shared Function Get_Criterion_Rule_Address(Value As String) As Integer
        Dim Value_Out As Integer = 4
        If Value.ToLower().Contains("cep_uf") Then
            Value_Out = 0
        ElseIf Value.ToString.ToLower.Contains("cep_cidade") Then
            Value_Out = 1
        ElseIf Value.ToString.ToLower.Contains("cep_distrito") Then
            Value_Out = 2
        ElseIf Value.ToString.ToLower.Contains("cep_bairro") Then
            Value_Out = 3
        End If

        Get_Criterion_Rule_Address = Value_Out
    End Function

    ''' <summary>
    ''' Sets to "0" every field below the changed one, so a parent edit never leaves stale child
    ''' ids. For example, Value "Txt_Id_Cep_Distrito" gives level 2, which zeroes the bairro and
    ''' logradouro fields. Level 4 zeroes cidade through logradouro. Each matching control is cast
    ''' to TextBox, so the controls returned by Get_Control_Criterion_Clear_Address must be
    ''' TextBoxes.
    ''' </summary>
    Public Shared Sub Set_Clear_Fields_Address(ByRef Control_Owner As Control, Value As String)
        Dim Fields As Control() = Get_Control_Criterion_Clear_Address(Control_Owner)
        Dim Criterion_Clear As Integer = Get_Criterion_Clear_Address(Value)
        For Each Item As Control In Fields
            If Criterion_Clear >= 4 And Item.Name.ToString.ToLower.Contains("cidade") Then
                CType(Item, TextBox).Text = "0"
            End If
            If Criterion_Clear >= 3 And Item.Name.ToString.ToLower.Contains("distrito") Then
                CType(Item, TextBox).Text = "0"
            End If
            If Criterion_Clear >= 2 And Item.Name.ToString.ToLower.Contains("bairro") Then
                CType(Item, TextBox).Text = "0"
            End If
            If Criterion_Clear >= 1 And Item.Name.ToString.ToLower.Contains("logradouro") Then
                CType(Item, TextBox).Text = "0"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns an empty string when the level is 0, which is the case for the uf field, since
    ''' nothing lies above it.
    ''' </summary>
    Public Shared Function Get_Criterion_Query_Address(ByRef Control_Owner As Control, Value As String) As String
        Dim Fields As Control() = Get_Control_Criterion_Address(Control_Owner)
        Dim Rule_Value As Integer = Get_Criterion_Rule_Address(Value)
        Dim Query As String = String.Empty
        Dim Column As String = String.Empty
        Dim Value_Get As Double = 0
        If Rule_Value > 0 Then
            For Each Item As Control In Fields
                If TypeOf Item Is TextBox Then
                    ' The normalized, lowercased name has "_cep_" replaced by "_" so the column
                    ' matches the table's naming. Backticks are stripped before quoting so the
                    ' identifier cannot close its own quotes.
                    Column = Normalize_Column_Name(Item.Name.ToString()).ToLower.Replace("_cep_", "_")
                    ' Non-numeric text counts as 0, and a zero or negative value adds no
                    ' condition. Only positive ids filter.
                    Value_Get = Convert.ToDouble(IIf(IsNumeric(CType(Item, TextBox).Text) = True, CType(Item, TextBox).Text, 0))
                    ' Level n admits the first n of uf, cidade, distrito, bairro. Example: Value
                    ' "Txt_Id_Cep_Distrito" gives level 2; with uf 35 and cidade 100 the result is
                    ' the uf column "= 35 AND" the cidade column "= 100". Conditions follow the
                    ' order of Fields.
                    If Value_Get > 0 And Rule_Value >= 1 And Column.Contains("uf") Then
                        Query &= IIf(Query.Trim.Length > 0, " AND ", "") & "`" & Column.Replace("`", "") & "` = " & Value_Get
                    End If
                    If Value_Get > 0 And Rule_Value >= 2 And Column.Contains("cidade") Then
                        Query &= IIf(Query.Trim.Length > 0, " AND ", "") & "`" & Column.Replace("`", "") & "` = " & Value_Get
                    End If
                    If Value_Get > 0 And Rule_Value >= 3 And Column.Contains("distrito") Then
                        Query &= IIf(Query.Trim.Length > 0, " AND ", "") & "`" & Column.Replace("`", "") & "` = " & Value_Get
                    End If
                    If Value_Get > 0 And Rule_Value >= 4 And Column.Contains("bairro") Then
                        Query &= IIf(Query.Trim.Length > 0, " AND ", "") & "`" & Column.Replace("`", "") & "` = " & Value_Get
                    End If
                End If
            Next
        End If
        Get_Criterion_Query_Address = Query
    End Function

    ''' <summary>
    ''' Refreshes the cascade after any id change. A positive id unlocks the next id field and
    ''' enables the search, navigation and registration buttons in the same slot. A zero id blanks
    ''' its own descriptor.
    ''' </summary>
    Public Shared Sub Set_Enable_Clear_Address(ByRef Control_Owner As Control)
        'This region controls the start of GUI objects in front of values return on tables
        Dim Fields_Id As TextBox() = Get_Control_Rule_Address_Id(Control_Owner)
        Dim Fields_Bt_Search As Button() = Get_Control_Rule_Address_Buttons(Control_Owner, CO_Btn_Search)
        Dim Fields_Bt_First As Button() = Get_Control_Rule_Address_Buttons(Control_Owner, CO_Btn_First)
        Dim Fields_Bt_Previous As Button() = Get_Control_Rule_Address_Buttons(Control_Owner, CO_Btn_Previous)
        Dim Fields_Bt_Next As Button() = Get_Control_Rule_Address_Buttons(Control_Owner, CO_Btn_Next)
        Dim Fields_Bt_Last As Button() = Get_Control_Rule_Address_Buttons(Control_Owner, CO_Btn_Last)
        Dim Fields_Bt_Registration As Button() = Get_Control_Rule_Address_Buttons(Control_Owner, CO_Btn_Registration)
        Dim Fields_Ds As TextBox() = Get_Control_Rule_Address_Ds(Control_Owner)
        Dim Value As Double = 0
        If Fields_Id IsNot Nothing Then
            'if not 0 or alpha character is enable
            For i As Integer = 0 To Fields_Id.Length - 1
                ' Fields_Id(i + 1) is read for i from 0 to 3, so the id array must hold at least
                ' five entries. Button slot i pairs with id i, and each button array is only
                ' touched where the slot is not Nothing.
                Value = Convert.ToDouble(IIf(IsNumeric(Fields_Id(i).Text) = True, Fields_Id(i).Text, 0))
                If i < 4 Then
                    Fields_Id(i + 1).ReadOnly = Not Value > 0
                    If Fields_Bt_Search IsNot Nothing AndAlso Fields_Bt_Search(i) IsNot Nothing Then Fields_Bt_Search(i).Enabled = Value > 0
                    If Fields_Bt_First IsNot Nothing AndAlso Fields_Bt_First(i) IsNot Nothing Then Fields_Bt_First(i).Enabled = Value > 0
                    If Fields_Bt_Next IsNot Nothing AndAlso Fields_Bt_Next(i) IsNot Nothing Then Fields_Bt_Next(i).Enabled = Value > 0
                    If Fields_Bt_Previous IsNot Nothing AndAlso Fields_Bt_Previous(i) IsNot Nothing Then Fields_Bt_Previous(i).Enabled = Value > 0
                    If Fields_Bt_Last IsNot Nothing AndAlso Fields_Bt_Last(i) IsNot Nothing Then Fields_Bt_Last(i).Enabled = Value > 0
                    If Fields_Bt_Registration IsNot Nothing AndAlso Fields_Bt_Registration(i) IsNot Nothing Then Fields_Bt_Registration(i).Enabled = Value > 0
                End If
            Next
            'if 0 is clear descriptor fields
            For i As Integer = (Fields_Id.Length - 1) To 0 Step -1
                ' Fields_Ds is indexed in step with Fields_Id, so it needs at least as many
                ' entries.
                If Convert.ToDouble(IIf(IsNumeric(Fields_Id(i).Text) = True, Fields_Id(i).Text, 0)) = 0 Then
                    If Fields_Ds IsNot Nothing Then Fields_Ds(i).Clear()
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds the filter from the uf and cidade id boxes, with "Txt_" and "Cep_" removed from each
    ''' name. Txt_Id_Cep_Uf holding 35 and Txt_Id_Cep_Cidade holding 100 give "`id_uf` = 35 AND
    ''' `id_cidade` = 100". Non-numeric text becomes 0.
    ''' </summary>
    Public Shared Sub Set_Fields_Distrito(ByRef Control_Owner As Control, ByRef Fields As Control())
        Dim Names As String() = New String() {"Txt_Id_Cep_Uf", "Txt_Id_Cep_Cidade"}
        Dim Query As String = String.Empty
        Dim Value As Double = 0
        Dim Controls_Group As Control.ControlCollection = Control_Owner.Controls
        Dim Controls_Name As Control() = Nothing
        For i As Integer = Names.GetLowerBound(0) To Names.GetUpperBound(0)
            Controls_Name = Controls_Group.Find(Names(i).ToString(), True)
            For Each Item In Controls_Name
                If TypeOf Item Is TextBox Then
                    Query &= IIf(Query.Trim().Length > 0, " AND ", "")
                    Query &= "`" & Item.Name.Replace("Txt_", "").Replace("Cep_", "").ToLower() & "` = " & Convert.ToDouble(IIf(IsNumeric(CType(Item, TextBox).Text), CType(Item, TextBox).Text, 0))
                End If
            Next
        Next
        ' Mod_Hand.Get_Value_Field_Table is asked for "id" from "distrito" under that filter, with
        ' 0 passed as the default. Only a positive result is handed, with Fields, to
        ' Mod_Query.Search_Sub_Table_Default to fill the distrito controls.
        Value = CType(Mod_Hand.Get_Value_Field_Table("id", "distrito", Query, 0, Integracao.BD_Cep_Nss, False, False), Double)
        If Value > 0 Then Mod_Query.Search_Sub_Table_Default(Value, "cep_distrito", Fields, "", CO_Navigate_Broad, Integracao.BD_Cep_Nss, "", Nothing)
    End Sub

    Public Shared Sub Set_Cnf_Mcpse_Fields_Ti()
    End Sub

    ''' <summary>
    ''' Each row's third column, index 2, prefixed with "txt_", names one control to look up. With
    ''' no rows the column list stays empty and the function returns Nothing.
    ''' </summary>
    Public Shared Function Get_Fields_Mcpse(ByRef Control_Owner As Control, Table_Name As String, Id_Tuc As Double, Mcpse(,) As String) As Control()
        Dim Columns As String = String.Empty
        For i = Mcpse.GetLowerBound(0) To Mcpse.GetUpperBound(0)
            Columns &= IIf(Columns.Trim().Length > 0, ",", "") & "txt_" & Mcpse(i, 2)
        Next
        Dim Fields() As String = Split(Columns, ",")
        ' Sized for every name; found controls are packed from index 0 using Count rather than i,
        ' so names with no match leave no gap.
        Dim Mcpse_Fields(Fields.GetUpperBound(0)) As Control
        Dim Controls_Group As Control.ControlCollection = Control_Owner.Controls
        Dim Controls_Name As Control() = Nothing
        'Verify the Cont of Items coincides of case different have any error on Query
        Dim Count As Integer = 0
        Dim Count_Compare As Integer = 0
        If Columns.Trim.Length > 0 Then
            For i = Fields.GetLowerBound(0) To Fields.GetUpperBound(0)
                Controls_Name = Controls_Group.Find(Fields(i).ToString(), True)
                ' A name with matches always advances Count. The slot is only filled when a match
                ' is a TextBox, ComboBox, CheckBox, DateTimePicker or PictureBox, otherwise it
                ' stays Nothing.
                If Controls_Name.Count > 0 Then
                    For Each Item As Control In Controls_Name
                        If TypeOf Item Is TextBox Then
                            Mcpse_Fields(Count) = CType(Item, TextBox)
                        ElseIf TypeOf Item Is ComboBox Then
                            Mcpse_Fields(Count) = CType(Item, ComboBox)
                        ElseIf TypeOf Item Is CheckBox Then
                            Mcpse_Fields(Count) = CType(Item, CheckBox)
                        ElseIf TypeOf Item Is DateTimePicker Then
                            Mcpse_Fields(Count) = CType(Item, DateTimePicker)
                        ElseIf TypeOf Item Is PictureBox Then
                            Mcpse_Fields(Count) = CType(Item, PictureBox)
                        End If
                    Next
                    Count += 1
                End If
                'Recept Columns sum
                Count_Compare += 1
            Next
            'Check if the values across equal data else Change the Array Size
            If Count <> Count_Compare Then ReDim Preserve Mcpse_Fields(0 To Count - 1)
            ' When some names were not found the array is trimmed to Count. For example, 5 names
            ' with 3 found return 3 controls, and 0 found returns an empty array rather than
            ' Nothing.
            Get_Fields_Mcpse = Mcpse_Fields
        Else
            Get_Fields_Mcpse = Nothing
        End If
    End Function

    ''' <summary>
    ''' Gets the comma-separated column list from Mod_Search_Setting.Get_Columns_Name_Table_Name and
    ''' finds a control for each column name. When Prefix is True, Schema_Name is replaced by
    ''' Get_Schema_Name_Prefix first. Packing, trimming and the Nothing result on an empty list work
    ''' as in Get_Fields_Mcpse.
    ''' </summary>
    Public Shared Function Get_Fields_Control(ByRef Control_Owner As Control, Table_Name As String, Optional Type_Valid As Integer = 0, Optional Schema_Name As String = "", Optional Prefix As Boolean = False) As Control()
        'Criação de Objeto
        'Retorna Objeto

        If Prefix = True Then Schema_Name = Get_Schema_Name_Prefix(Schema_Name)
        Dim Columns As String = Mod_Search_Setting.Get_Columns_Name_Table_Name(Table_Name, Type_Valid, Schema_Name, True, True)
        Dim Fields() As String = Split(Columns, ",")
        Dim Controls_Fields(Fields.GetUpperBound(0)) As Control
        Dim Controls_Group As Control.ControlCollection = Control_Owner.Controls
        Dim Controls_Name As Control() = Nothing
        'Verify the Cont of Items coincides of case different have any error on Query
        Dim Count As Integer = 0
        Dim Count_Compare As Integer = 0
        If Columns.Trim.Length > 0 Then
            For i = Controls_Fields.GetLowerBound(0) To Controls_Fields.GetUpperBound(0)
                Controls_Name = Controls_Group.Find(Fields(i).ToString(), True)
                If Controls_Name.Length > 0 Then
                    For Each Item As Control In Controls_Name
                        If TypeOf Item Is TextBox Then
                            Controls_Fields(Count) = CType(Item, TextBox)
                        ElseIf TypeOf Item Is ComboBox Then
                            Controls_Fields(Count) = CType(Item, ComboBox)
                        ElseIf TypeOf Item Is CheckBox Then
                            Controls_Fields(Count) = CType(Item, CheckBox)
                        ElseIf TypeOf Item Is DateTimePicker Then
                            Controls_Fields(Count) = CType(Item, DateTimePicker)
                        ElseIf TypeOf Item Is PictureBox Then
                            Controls_Fields(Count) = CType(Item, PictureBox)
                        End If
                    Next
                    Count += 1
                End If
                'Recept Columns sum
                Count_Compare += 1
            Next
            'Check if the values across equal data else Change the Array Size
            If Count <> Count_Compare Then ReDim Preserve Controls_Fields(0 To Count - 1)
            Get_Fields_Control = Controls_Fields
        Else
            Get_Fields_Control = Nothing
        End If

    End Function

    ''' <summary>
    ''' Drives the toolbar's record state machine; New and Cancel share one button whose caption,
    ''' image and tooltip swap on each call. Txt_Id and the New, Save, Delete, Search and Close
    ''' buttons must all exist for the branches that use them. Chk_Ativo is optional.
    ''' </summary>
    Public Shared Sub Rule_Button_Registration_Default(ByRef Control_Owner As Control, ByRef Tools_Bars As ToolStrip, Rule As String, Optional Clear_Form As Boolean = True)

        Dim Bt_Remove_Ds As Image = My.Resources.remove
        Dim Bt_Add_Ds As Image = My.Resources.add
        Dim Bt_New As ToolStripButton = Nothing
        Dim Bt_Save As ToolStripButton = Nothing
        Dim Bt_Delete As ToolStripButton = Nothing
        Dim Bt_Search As ToolStripButton = Nothing
        Dim Bt_Close As ToolStripButton = Nothing
        Dim Txt_Id As TextBox = Nothing
        Dim Chk_Ativo As CheckBox = Nothing
        Dim Controls_Group As Control.ControlCollection = Control_Owner.Controls
        Dim Controls_Name As Control() = Nothing
        Dim Fields_Name() As String = New String() {"Txt_Id", "Chk_Ativo"}
        'Identify Objects form Id, Cancel Form
        For i = Fields_Name.GetLowerBound(0) To Fields_Name.GetUpperBound(0)
            Controls_Name = Controls_Group.Find(Fields_Name(i).ToString(), True)
            For Each Item In Controls_Name
                If TypeOf Item Is TextBox Then
                    Txt_Id = CType(Item, TextBox)
                ElseIf TypeOf Item Is CheckBox Then
                    Chk_Ativo = CType(Item, CheckBox)
                End If
            Next
        Next
        'Identify Buttons Navigate
        For Each Item In Tools_Bars.Items
            If TypeOf Item Is ToolStripButton Then
                ' A ToolStripButton's ToString gives its Text. Matching uses Contains on the
                ' lowercased caption without "&", and the first matching branch decides which role
                ' a button takes.
                If Item.ToString.ToLower.Replace("&", "").Contains(CO_Rule_New) Or Item.ToString.ToLower.Replace("&", "").Contains(CO_Rule_Cancel) Then
                    Bt_New = CType(Item, ToolStripButton)
                ElseIf Item.ToString.ToLower.Replace("&", "").Contains(CO_Rule_Save) Then
                    Bt_Save = CType(Item, ToolStripButton)
                ElseIf Item.ToString.ToLower.Replace("&", "").Contains(CO_Rule_Delete) Then
                    Bt_Delete = CType(Item, ToolStripButton)
                ElseIf Item.ToString.ToLower.Replace("&", "").Contains(CO_Rule_Search) Then
                    Bt_Search = CType(Item, ToolStripButton)
                ElseIf Item.ToString.ToLower.Replace("&", "").Contains(CO_Rule_Close) Then
                    Bt_Close = CType(Item, ToolStripButton)
                End If
            End If
        Next

        'Set visible 
        Set_Visible_Rule_Button(Bt_New, Bt_Save, Bt_Delete, Bt_Search, Usuario.Rule)
        'Set Enable
        Select Case Rule.ToLower.Replace("&", "")
            ' Which way the toggle goes depends on Bt_New's caption before the call. While it
            ' shows the New label, Save is enabled and Search, Close and Txt_Id are disabled while
            ' the caption switches to Cancel with the remove image. A second call reverses all of
            ' it.
            Case CO_Rule_New, CO_Rule_Cancel
                If Clear_Form = True Then Form_Clear(Control_Owner)
                If Not Chk_Ativo Is Nothing Then Chk_Ativo.Checked = True
                Txt_Id.Text = "0"
                Bt_Save.Enabled = CType(Bt_New.Text.ToLower.Replace("&", ""), String) = CO_Rule_New
                Bt_Delete.Enabled = False
                Bt_Search.Enabled = CType(Bt_New.Text.ToLower.Replace("&", ""), String) = CO_Rule_Cancel
                Bt_Close.Enabled = CType(Bt_New.Text.ToLower.Replace("&", ""), String) = CO_Rule_Cancel
                Txt_Id.Enabled = CType(Bt_New.Text.ToLower.Replace("&", ""), String) = CO_Rule_Cancel
                ' The image and caption are chosen from the old caption.
                Bt_New.Image = CType(IIf(CType(Bt_New.Text.ToLower.Replace("&", ""), String) = CO_Rule_New,
                                                Bt_Remove_Ds, Bt_Add_Ds), Image)
                Bt_New.Text = CType(IIf(CType(Bt_New.Text.ToLower.Replace("&", ""), String) = CO_Rule_New,
                                             "&" & StrConv(CO_Rule_Cancel, VbStrConv.ProperCase), "&" & StrConv(CO_Rule_New, VbStrConv.ProperCase)), String)
                ' This runs after the caption change, so it tests the new caption. A button now
                ' showing Cancel gets the Cancel shortcut hint.
                Bt_New.ToolTipText = CType(IIf(CType(Bt_New.Text.ToLower.Replace("&", ""), String) = CO_Rule_Cancel,
                                             StrConv(CO_Rule_Cancel, VbStrConv.ProperCase) & " (Alt + C ou ESC)",
                                             StrConv(CO_Rule_New, VbStrConv.ProperCase) & " (Alt + N ou F2)"), String)
            Case CO_Rule_Delete
                If Clear_Form Then Form_Clear(Control_Owner)
                If Not Chk_Ativo Is Nothing Then Chk_Ativo.Checked = True
                Txt_Id.Text = "0"
                Bt_Save.Enabled = False
                Bt_Delete.Enabled = False
            Case CO_Rule_Save
                Bt_New.Image = Bt_Add_Ds
                Bt_New.Text = "&" & StrConv(CO_Rule_New, VbStrConv.ProperCase)
                ' Save, Delete, Close and Search are enabled only for a positive numeric id, that
                ' is, once a saved record is loaded. Non-numeric text counts as 0.
                Bt_Save.Enabled = IIf(IsNumeric(Txt_Id.Text), Txt_Id.Text, 0) > 0
                Bt_Delete.Enabled = IIf(IsNumeric(Txt_Id.Text), Txt_Id.Text, 0) > 0
                Bt_Close.Enabled = IIf(IsNumeric(Txt_Id.Text), Txt_Id.Text, 0) > 0
                Bt_Search.Enabled = IIf(IsNumeric(Txt_Id.Text), Txt_Id.Text, 0) > 0
            Case CO_Rule_Search
                Bt_Save.Enabled = IIf(IsNumeric(Txt_Id.Text), Txt_Id.Text, 0) > 0
                Bt_Delete.Enabled = IIf(IsNumeric(Txt_Id.Text), Txt_Id.Text, 0) > 0
        End Select
        ' An enabled Txt_Id stays enabled only while it has text; a disabled one stays disabled.
        Txt_Id.Enabled = CType(IIf(Txt_Id.Enabled, Txt_Id.Text.Length > 0, Txt_Id.Enabled), Boolean)

    End Sub

    ''' <summary>
    ''' Each button's visibility comes straight from its Usuario permission flag, and missing
    ''' buttons are skipped. Close is not affected.
    ''' </summary>
    Public Shared Sub Set_Visible_Rule_Button(ByRef Tsb_New As ToolStripButton, ByRef Tsb_Save As ToolStripButton, ByRef Tsb_Delete As ToolStripButton, ByRef Tsb_Search As ToolStripButton, Vl_Rule As Integer)
        If Not Tsb_Search Is Nothing Then Tsb_Search.Visible = Usuario.Rule_Search
        If Not Tsb_New Is Nothing Then Tsb_New.Visible = Usuario.Rule_New
        If Not Tsb_Save Is Nothing Then Tsb_Save.Visible = Usuario.Rule_Save
        If Not Tsb_Delete Is Nothing Then Tsb_Delete.Visible = Usuario.Rule_Delete
    End Sub

    ''' <summary>
    ''' Here captions must equal the constants exactly, not merely contain them. A blank Value shows
    ''' hidden New, Cancel, Delete and Search buttons, but buttons that are already visible are
    ''' never hidden. Save is always enabled.
    ''' </summary>
    Public Shared Sub Rule_Inicialize_Tools_Bars_Criterion_Onwer(ByRef Tools_Bars As ToolStrip, Value As String)
        For Each Item In Tools_Bars.Items
            If TypeOf Item Is ToolStripButton Then
                Select Case Item.ToString.ToLower.Replace("&", "")
                    Case CO_Rule_New
                        If Not CType(Item, ToolStripButton).Visible Then CType(Item, ToolStripButton).Visible = Value.Trim.Length = 0
                    Case CO_Rule_Cancel
                        If Not CType(Item, ToolStripButton).Visible Then CType(Item, ToolStripButton).Visible = Value.Trim.Length = 0
                    Case CO_Rule_Delete
                        If Not CType(Item, ToolStripButton).Visible Then CType(Item, ToolStripButton).Visible = Value.Trim.Length = 0
                    Case CO_Rule_Search
                        If Not CType(Item, ToolStripButton).Visible Then CType(Item, ToolStripButton).Visible = Value.Trim.Length = 0
                    Case CO_Rule_Save
                        CType(Item, ToolStripButton).Enabled = True
                End Select
            ElseIf TypeOf Item Is ToolStripSeparator Then
                ' The separator named "separator2", in any letter case, is shown when Value is
                ' blank and hidden otherwise, in either direction.
                Select Case CType(Item, ToolStripSeparator).Name.ToLower.Replace("&", "")
                    Case "separator2"
                        CType(Item, ToolStripSeparator).Visible = Value.Trim.Length = 0
                End Select
            End If
        Next
    End Sub

#End Region

End Class
'PARTES COMUNS ENTRE OS CADASTROS
