Imports System.Reflection

''' <summary>
''' The search window of the registration forms. Clas_Pesquisa fills P0..P16 and shows it modeless
''' with Show(owner). It lists the rows of the table (or of a complete query) with the columns,
''' headers and alignments of the table's search settings, narrows them by a text typed against
''' the filter columns and by the values of the combo filters, and hands the chosen row back to the
''' owner form: the owner's method named in P1_Origin_Method is called with the value of the return
''' column, then P11 and P16, as many of these as that method takes, each converted to the type of
''' its parameter.
''' A row is chosen by a double click or Enter on the grid, by the Selecionar button, or by a
''' program through Choose_Row. The controls are found by name: dgv_Search, cbo_Filter_Column,
''' txt_Filter, btn_Filter, flp_Combo_Filters (one cbo_Combo_Filter_&lt;column&gt; each), lbl_Count,
''' btn_Select and btn_Close.
''' </summary>
Public Class Frm_Pesquisa_Simples
    Inherits Form

    Private Const All_Fields As String = "Todos os campos"
    Private Const All_Values As String = "(Todos)"

    Private ReadOnly flp_Filter As New FlowLayoutPanel
    Private ReadOnly lbl_Filter As New Label
    Private WithEvents cbo_Filter_Column As New ComboBox
    Private WithEvents txt_Filter As New TextBox
    Private WithEvents btn_Filter As New Button
    Private ReadOnly flp_Combo_Filters As New FlowLayoutPanel
    Private WithEvents dgv_Search As New DataGridView
    Private ReadOnly pnl_Bottom As New Panel
    Private ReadOnly lbl_Count As New Label
    Private WithEvents btn_Select As New Button
    Private WithEvents btn_Close As New Button

    ''' <summary>Every row the query gave, and the rows left by the filters (the grid's source).</summary>
    Private M_Rows As New DataTable
    Private M_Shown As New DataTable
    ''' <summary>How many of the first result columns are the search columns (the rest feed the combo filters).</summary>
    Private M_Display_Count As Integer
    ''' <summary>Result column index of each filter column, and of each combo filter.</summary>
    Private ReadOnly M_Filter_Columns As New List(Of Integer)
    Private ReadOnly M_Combo_Filters As New List(Of KeyValuePair(Of Integer, ComboBox))
    Private M_Loaded As Boolean
    Private M_Filling As Boolean
    Private M_Query As String = ""
    Private M_Error As String = ""
    Private M_Selected_Value As Object

    Private M_Title As String = ""

#Region "P0..P16: what the caller sets"

    ''' <summary>Title of the window.</summary>
    Public Property P0_Search_Window_Title As String
        Get
            Return M_Title
        End Get
        Set(ByVal Value As String)
            M_Title = If(Value, "")
            Text = M_Title
        End Set
    End Property

    ''' <summary>Name of the owner form's method that receives the chosen row.</summary>
    Public Property P1_Origin_Method As String = ""

    ''' <summary>
    ''' The table searched: "table" (in the schema of P14), "schema.table" (names with or without
    ''' backticks), or with P12_Completed_Query the whole SELECT to run.
    ''' </summary>
    Public Property P2_Table_Name As String = ""

    ''' <summary>SQL condition of the rows listed (the WHERE text without WHERE), as the caller gives it.</summary>
    Public Property P3_Optional_Criterion As String = ""

    ''' <summary>ORDER BY list, without ORDER BY; "" keeps the server's order.</summary>
    Public Property P4_Order_By As String = ""

    ''' <summary>One row per search column: (i, 0) the friendly name shown as header, (i, 1) the alignment E, C or D.</summary>
    Public Property P5_Columns_Friend_Alignment As String(,)

    ''' <summary>The search columns, in the order shown.</summary>
    Public Property P6_Columns_Name As String()

    ''' <summary>The search columns the typed text is matched against (all search columns when none).</summary>
    Public Property P7_Columns_Filter As String()

    ''' <summary>True: the chosen row is handed to the owner's method; False: the window only shows rows.</summary>
    Public Property P8_Return_Result As Boolean = True

    ''' <summary>GROUP BY list, without GROUP BY; "" for none.</summary>
    Public Property P9_Group_By As String = ""

    ''' <summary>Index, among the search columns, of the column whose value is handed back (0: the first, usually `id`).</summary>
    Public Property P10_Return_Columns_Deal As Integer

    ''' <summary>Second argument of the owner's method (the table searched, for the sub-table lookups).</summary>
    Public Property P11_Return_Second_Parameter As String = ""

    ''' <summary>True: P2_Table_Name holds a complete SELECT; P3, P9 and P4 then apply to its rows.</summary>
    Public Property P12_Completed_Query As Boolean

    ''' <summary>One row per combo filter: (i, 0) the column, (i, 1) its friendly name, (i, 2) its data type.</summary>
    Public Property P13_Filters_ComboBox As String(,)

    ''' <summary>Schema of the table when P2 names none; "" for the connected schema.</summary>
    Public Property P14_Schema_Name As String = ""

    ''' <summary>Third argument of the owner's method (the name of the control that asked, when the caller wants it back).</summary>
    Public Property P16_Return_Third_Parameter As String = ""

#End Region

#Region "What a program reads"

    ''' <summary>The value handed back by the last choice (Nothing before any).</summary>
    Public ReadOnly Property Selected_Value As Object
        Get
            Return M_Selected_Value
        End Get
    End Property

    ''' <summary>The SELECT the window ran.</summary>
    Public ReadOnly Property Query_Text As String
        Get
            Return M_Query
        End Get
    End Property

    ''' <summary>The rows the grid shows, in the grid's order.</summary>
    Public ReadOnly Property Rows_Shown As DataView
        Get
            Return M_Shown.DefaultView
        End Get
    End Property

    ''' <summary>Why the query failed ("" when it ran).</summary>
    Public ReadOnly Property Load_Error As String
        Get
            Return M_Error
        End Get
    End Property

#End Region

    Public Sub New()
        Name = "Frm_Pesquisa_Simples"
        Text = "Pesquisar"
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(780, 460)
        MinimizeBox = False
        ShowInTaskbar = False
        KeyPreview = True

        lbl_Filter.Name = "lbl_Filter"
        lbl_Filter.Text = "Filtrar por:"
        lbl_Filter.AutoSize = True
        lbl_Filter.Margin = New Padding(3, 7, 3, 3)
        cbo_Filter_Column.Name = "cbo_Filter_Column"
        cbo_Filter_Column.DropDownStyle = ComboBoxStyle.DropDownList
        cbo_Filter_Column.Width = 200
        txt_Filter.Name = "txt_Filter"
        txt_Filter.Width = 300
        btn_Filter.Name = "btn_Filter"
        btn_Filter.Text = "Filtrar"
        btn_Filter.AutoSize = True

        flp_Filter.Name = "flp_Filter"
        flp_Filter.Dock = DockStyle.Top
        flp_Filter.AutoSize = True
        flp_Filter.WrapContents = False
        flp_Filter.Controls.AddRange(New Control() {lbl_Filter, cbo_Filter_Column, txt_Filter, btn_Filter})

        flp_Combo_Filters.Name = "flp_Combo_Filters"
        flp_Combo_Filters.Dock = DockStyle.Top
        flp_Combo_Filters.AutoSize = True

        dgv_Search.Name = "dgv_Search"
        dgv_Search.Dock = DockStyle.Fill
        dgv_Search.ReadOnly = True
        dgv_Search.AllowUserToAddRows = False
        dgv_Search.AllowUserToDeleteRows = False
        dgv_Search.MultiSelect = False
        dgv_Search.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgv_Search.AutoGenerateColumns = False
        dgv_Search.RowHeadersVisible = False

        lbl_Count.Name = "lbl_Count"
        btn_Select.Name = "btn_Select"
        btn_Select.Text = "Selecionar"
        btn_Close.Name = "btn_Close"
        btn_Close.Text = "Fechar"
        pnl_Bottom.Name = "pnl_Bottom"
        Lay_Bottom_Bar(pnl_Bottom, lbl_Count, btn_Select, btn_Close)

        ' The grid comes first in the z-order so that it takes the room the docked bars leave.
        Controls.AddRange(New Control() {dgv_Search, flp_Combo_Filters, flp_Filter, pnl_Bottom})
        AcceptButton = Nothing
        CancelButton = btn_Close
    End Sub

#Region "Loading and filtering"

    ''' <summary>Runs the query and fills the grid and the filter lists (the window does it when it loads, once).</summary>
    Public Sub Load_Data()
        M_Loaded = True
        M_Error = ""
        Text = M_Title

        Dim Search_Columns As List(Of String) = Names_Of(P6_Columns_Name)
        Dim Combo_Columns As List(Of String) = Combo_Filter_Columns()
        Dim Extra_Columns As New List(Of String)
        For Each Column As String In Combo_Columns
            If Index_Of(Search_Columns, Column) < 0 AndAlso Index_Of(Extra_Columns, Column) < 0 Then Extra_Columns.Add(Column)
        Next

        M_Query = Build_Query(Search_Columns, Extra_Columns)
        M_Rows = New DataTable
        Try
            Dim Recordset As New ADODB.Recordset
            If M_Query.Trim.Length = 0 Then
                M_Error = "Nenhuma tabela de pesquisa."
            ElseIf Clas_MySQL.Query_Consult(M_Query, Recordset) Then
                M_Rows = Read_Table(Recordset)
            Else
                M_Error = "A pesquisa não pôde ser executada."
                If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then M_Error &= " " & Clas_MySQL.Adodb_Connection.Errors(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description
            End If
        Catch ex As Exception
            M_Error = ex.Message
        End Try

        ' With no search columns every column of the result is shown under its own name.
        M_Display_Count = If(Search_Columns.Count = 0, M_Rows.Columns.Count, Math.Min(Search_Columns.Count, M_Rows.Columns.Count))

        Build_Grid_Columns()
        Build_Filter_Lists(Search_Columns, Extra_Columns)
        Apply_Filter()
    End Sub

    ''' <summary>
    ''' The SELECT of the search columns (and of the combo filter columns not among them) from the
    ''' table, with the caller's criterion, grouping and order.
    ''' </summary>
    Private Function Build_Query(ByVal Search_Columns As List(Of String), ByVal Extra_Columns As List(Of String)) As String
        Dim Source As String = If(P2_Table_Name, "").Trim
        If Source.Length = 0 Then Return ""
        Dim Tail As String = Clause(" WHERE ", P3_Optional_Criterion) & Clause(" GROUP BY ", P9_Group_By) & Clause(" ORDER BY ", P4_Order_By)

        If P12_Completed_Query Then
            If Tail.Length = 0 Then Return Source
            Return "SELECT * FROM (" & Source & ") AS `pesquisa`" & Tail
        End If

        Dim Select_List As New List(Of String)
        If Search_Columns.Count = 0 Then
            Select_List.Add("*")
        Else
            For Each Column As String In Search_Columns
                Select_List.Add(Column_Expression(Column))
            Next
        End If
        For Each Column As String In Extra_Columns
            Select_List.Add(Column_Expression(Column))
        Next
        Return "SELECT " & String.Join(", ", Select_List) & " FROM " & Table_Reference(Source) & Tail
    End Function

    ''' <summary>`schema`.`table` of P2 (its own schema, else P14, else the connected one).</summary>
    Private Function Table_Reference(ByVal Source As String) As String
        Dim Name As String = Source.Replace("`", "").Trim
        Dim Dot As Integer = Name.IndexOf("."c)
        If Dot >= 0 AndAlso Name.Substring(0, Dot).Trim.Length > 0 Then
            Return Quote_Name(Name.Substring(0, Dot)) & "." & Quote_Name(Name.Substring(Dot + 1))
        End If
        If Dot >= 0 Then Name = Name.Substring(Dot + 1)
        Return Quote_Name(Mod_Hand.Schema_Or_Connected(P14_Schema_Name)) & "." & Quote_Name(Name)
    End Function

    ''' <summary>A plain column name between backticks; anything else (an expression) as given.</summary>
    Private Shared Function Column_Expression(ByVal Column As String) As String
        Dim Name As String = Column.Replace("`", "").Trim
        If System.Text.RegularExpressions.Regex.IsMatch(Name, "^[A-Za-z0-9_$]+$") Then Return Quote_Name(Name)
        Return Column
    End Function

    Private Shared Function Clause(ByVal Keyword As String, ByVal Text As String) As String
        Dim Value As String = If(Text, "").Trim
        If Value.Length = 0 Then Return ""
        ' A list that already starts with its keyword is used as it is.
        If Value.StartsWith(Keyword.Trim, StringComparison.OrdinalIgnoreCase) Then Return " " & Value
        Return Keyword & Value
    End Function

    ''' <summary>The non-blank names of a list, without backticks.</summary>
    Private Shared Function Names_Of(ByVal Names() As String) As List(Of String)
        Dim Result As New List(Of String)
        If Names Is Nothing Then Return Result
        For Each Name As String In Names
            If Name IsNot Nothing AndAlso Name.Trim.Length > 0 Then Result.Add(Name.Replace("`", "").Trim)
        Next
        Return Result
    End Function

    Private Shared Function Index_Of(ByVal Names As List(Of String), ByVal Name As String) As Integer
        Dim Wanted As String = Name.Replace("`", "").Trim
        For Index As Integer = 0 To Names.Count - 1
            If String.Equals(Names(Index), Wanted, StringComparison.OrdinalIgnoreCase) Then Return Index
        Next
        Return -1
    End Function

    Private Function Combo_Filter_Columns() As List(Of String)
        Dim Result As New List(Of String)
        If P13_Filters_ComboBox Is Nothing OrElse P13_Filters_ComboBox.Rank <> 2 Then Return Result
        For Row As Integer = 0 To P13_Filters_ComboBox.GetUpperBound(0)
            Dim Column As String = P13_Filters_ComboBox(Row, 0)
            If Column IsNot Nothing AndAlso Column.Trim.Length > 0 Then Result.Add(Column.Replace("`", "").Trim)
        Next
        Return Result
    End Function

    ''' <summary>Header (friendly name) and alignment of search column Index, from P5.</summary>
    Private Function Friend_Alignment(ByVal Index As Integer, ByVal Part As Integer) As String
        If P5_Columns_Friend_Alignment Is Nothing OrElse P5_Columns_Friend_Alignment.Rank <> 2 Then Return ""
        If Index > P5_Columns_Friend_Alignment.GetUpperBound(0) OrElse Part > P5_Columns_Friend_Alignment.GetUpperBound(1) Then Return ""
        Return If(P5_Columns_Friend_Alignment(Index, Part), "").Trim
    End Function

    Private Sub Build_Grid_Columns()
        dgv_Search.DataSource = Nothing
        dgv_Search.Columns.Clear()
        For Index As Integer = 0 To M_Rows.Columns.Count - 1
            Dim Data_Column As DataColumn = M_Rows.Columns(Index)
            Dim Column As New DataGridViewTextBoxColumn With {.Name = Data_Column.ColumnName, .DataPropertyName = Data_Column.ColumnName,
                                                              .HeaderText = Data_Column.ColumnName, .SortMode = DataGridViewColumnSortMode.Automatic,
                                                              .Visible = Index < M_Display_Count}
            If Index < M_Display_Count Then
                Dim Header As String = Friend_Alignment(Index, 0)
                If Header.Length > 0 Then Column.HeaderText = Header
                Select Case Friend_Alignment(Index, 1).ToUpper
                    Case "C"
                        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case "D"
                        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case Else
                        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End Select
            End If
            If Data_Column.DataType Is GetType(Date) Then Column.DefaultCellStyle.Format = "dd/MM/yyyy HH:mm:ss"
            dgv_Search.Columns.Add(Column)
        Next
        If M_Display_Count > 0 AndAlso M_Display_Count <= dgv_Search.Columns.Count Then
            dgv_Search.Columns(M_Display_Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
    End Sub

    Private Sub Build_Filter_Lists(ByVal Search_Columns As List(Of String), ByVal Extra_Columns As List(Of String))
        M_Filling = True
        M_Filter_Columns.Clear()
        cbo_Filter_Column.Items.Clear()
        cbo_Filter_Column.Items.Add(New Filter_Item(-1, All_Fields))
        For Each Column As String In Names_Of(P7_Columns_Filter)
            Dim Index As Integer = If(Search_Columns.Count = 0, Result_Index(Column), Index_Of(Search_Columns, Column))
            If Index >= 0 AndAlso Index < M_Display_Count AndAlso Not M_Filter_Columns.Contains(Index) Then
                M_Filter_Columns.Add(Index)
                cbo_Filter_Column.Items.Add(New Filter_Item(Index, dgv_Search.Columns(Index).HeaderText))
            End If
        Next
        If M_Filter_Columns.Count = 0 Then
            For Index As Integer = 0 To M_Display_Count - 1
                M_Filter_Columns.Add(Index)
                cbo_Filter_Column.Items.Add(New Filter_Item(Index, dgv_Search.Columns(Index).HeaderText))
            Next
        End If
        cbo_Filter_Column.SelectedIndex = 0

        For Each Pair As KeyValuePair(Of Integer, ComboBox) In M_Combo_Filters
            RemoveHandler Pair.Value.SelectedIndexChanged, AddressOf Combo_Filter_Changed
        Next
        M_Combo_Filters.Clear()
        flp_Combo_Filters.Controls.Clear()
        If P13_Filters_ComboBox IsNot Nothing AndAlso P13_Filters_ComboBox.Rank = 2 Then
            For Row As Integer = 0 To P13_Filters_ComboBox.GetUpperBound(0)
                Dim Column As String = If(P13_Filters_ComboBox(Row, 0), "").Replace("`", "").Trim
                If Column.Length = 0 Then Continue For
                Dim Index As Integer = Index_Of(Search_Columns, Column)
                If Index < 0 Then Index = If(Search_Columns.Count = 0, Result_Index(Column), Search_Columns.Count + Index_Of(Extra_Columns, Column))
                If Index < 0 OrElse Index >= M_Rows.Columns.Count Then Continue For
                Dim Caption As String = If(P13_Filters_ComboBox.GetUpperBound(1) >= 1, If(P13_Filters_ComboBox(Row, 1), ""), "").Trim
                Dim Label As New Label With {.Name = "lbl_Combo_Filter_" & Column, .Text = If(Caption.Length > 0, Caption, Column) & ":",
                                             .AutoSize = True, .Margin = New Padding(3, 7, 3, 3)}
                Dim Combo As New ComboBox With {.Name = "cbo_Combo_Filter_" & Column, .DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
                Combo.Items.Add(All_Values)
                Dim Values As New SortedSet(Of String)(StringComparer.CurrentCultureIgnoreCase)
                For Each Data_Row As DataRow In M_Rows.Rows
                    Values.Add(Value_Text(Data_Row(Index)))
                Next
                For Each Value As String In Values
                    Combo.Items.Add(Value)
                Next
                Combo.SelectedIndex = 0
                AddHandler Combo.SelectedIndexChanged, AddressOf Combo_Filter_Changed
                flp_Combo_Filters.Controls.Add(Label)
                flp_Combo_Filters.Controls.Add(Combo)
                M_Combo_Filters.Add(New KeyValuePair(Of Integer, ComboBox)(Index, Combo))
            Next
        End If
        flp_Combo_Filters.Visible = M_Combo_Filters.Count > 0
        M_Filling = False
    End Sub

    Private Function Result_Index(ByVal Column As String) As Integer
        Return If(M_Rows.Columns.Contains(Column), M_Rows.Columns(Column).Ordinal, -1)
    End Function

    ''' <summary>
    ''' Shows the rows whose filter column (the one chosen, or any of them) contains the typed text,
    ''' in any case, and whose combo filter columns hold the values chosen.
    ''' </summary>
    Public Sub Apply_Filter()
        If M_Filling Then Return
        Dim Text As String = txt_Filter.Text.Trim
        Dim Columns As New List(Of Integer)
        Dim Chosen As Filter_Item = TryCast(cbo_Filter_Column.SelectedItem, Filter_Item)
        If Chosen IsNot Nothing AndAlso Chosen.Index >= 0 Then Columns.Add(Chosen.Index) Else Columns.AddRange(M_Filter_Columns)

        Dim Shown As DataTable = M_Rows.Clone()
        For Each Row As DataRow In M_Rows.Rows
            If Row_Matches(Row, Text, Columns) Then Shown.ImportRow(Row)
        Next
        M_Shown = Shown
        dgv_Search.DataSource = M_Shown
        lbl_Count.Text = If(M_Error.Length > 0, M_Error, M_Shown.Rows.Count & " registro(s)")
    End Sub

    Private Function Row_Matches(ByVal Row As DataRow, ByVal Text As String, ByVal Columns As List(Of Integer)) As Boolean
        For Each Pair As KeyValuePair(Of Integer, ComboBox) In M_Combo_Filters
            If Pair.Value.SelectedIndex > 0 AndAlso Not String.Equals(Value_Text(Row(Pair.Key)), CStr(Pair.Value.SelectedItem), StringComparison.CurrentCultureIgnoreCase) Then Return False
        Next
        If Text.Length = 0 Then Return True
        For Each Index As Integer In Columns
            If Cell_Text(Row, Index).IndexOf(Text, StringComparison.CurrentCultureIgnoreCase) >= 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>The text of a cell as the grid shows it (dates in the grid's format).</summary>
    Private Function Cell_Text(ByVal Row As DataRow, ByVal Index As Integer) As String
        Dim Value As Object = Row(Index)
        If TypeOf Value Is Date Then Return CDate(Value).ToString("dd/MM/yyyy HH:mm:ss")
        Return Value_Text(Value)
    End Function

#End Region

#Region "Choosing"

    ''' <summary>
    ''' Chooses row Row_Index of the grid (the current row when -1): keeps the value of the return
    ''' column (P10) in Selected_Value, hands it to the owner's method named in P1 when P8 is True,
    ''' and closes the window. False when there is no such row. Throws MissingMethodException when
    ''' the owner has no such method, and whatever that method throws.
    ''' </summary>
    Public Function Choose_Row(Optional ByVal Row_Index As Integer = -1) As Boolean
        Dim View As DataView = M_Shown.DefaultView
        If Row_Index < 0 Then Row_Index = If(dgv_Search.CurrentRow IsNot Nothing, dgv_Search.CurrentRow.Index, 0)
        If Row_Index < 0 OrElse Row_Index >= View.Count Then Return False

        Dim Column As Integer = If(P10_Return_Columns_Deal >= 0 AndAlso P10_Return_Columns_Deal < M_Shown.Columns.Count, P10_Return_Columns_Deal, 0)
        If M_Shown.Columns.Count = 0 Then Return False
        M_Selected_Value = View(Row_Index).Row(Column)

        If P8_Return_Result AndAlso If(P1_Origin_Method, "").Trim.Length > 0 AndAlso Owner IsNot Nothing Then
            Return_To_Owner(Owner, P1_Origin_Method.Trim, New Object() {M_Selected_Value, P11_Return_Second_Parameter, P16_Return_Third_Parameter})
        End If
        Close()
        Return True
    End Function

    ''' <summary>
    ''' Calls the method of the target: the given values fill its parameters in order, converted
    ''' to their types; a blank second or third value leaves an optional parameter at its default;
    ''' parameters beyond the values get their default.
    ''' </summary>
    Private Shared Sub Return_To_Owner(ByVal Target As Object, ByVal Method_Name As String, ByVal Values() As Object)
        Dim Method As MethodInfo = Find_Method(Target.GetType(), Method_Name)
        If Method Is Nothing Then Throw New MissingMethodException(Target.GetType().Name, Method_Name)
        Dim Parameters() As ParameterInfo = Method.GetParameters()
        Dim Arguments(Parameters.Length - 1) As Object
        For Index As Integer = 0 To Parameters.Length - 1
            Dim Parameter As ParameterInfo = Parameters(Index)
            Dim Parameter_Type As Type = If(Parameter.ParameterType.IsByRef, Parameter.ParameterType.GetElementType(), Parameter.ParameterType)
            Dim Blank As Boolean = Index >= Values.Length OrElse (Index > 0 AndAlso Value_Text(Values(Index)).Length = 0)
            If Blank AndAlso Parameter.IsOptional Then
                Arguments(Index) = If(Parameter.DefaultValue Is DBNull.Value OrElse Parameter.DefaultValue Is Missing.Value, Nothing, Parameter.DefaultValue)
            Else
                Arguments(Index) = Convert_Argument(If(Index < Values.Length, Values(Index), Nothing), Parameter_Type)
            End If
        Next
        Try
            Method.Invoke(Target, Arguments)
        Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
            Throw ex.InnerException
        End Try
    End Sub

    ''' <summary>The method of that name (any case, any access) that takes the most of the three values, else the first of that name.</summary>
    Private Shared Function Find_Method(ByVal Target_Type As Type, ByVal Method_Name As String) As MethodInfo
        Dim Best As MethodInfo = Nothing
        Dim Current As Type = Target_Type
        Do While Current IsNot Nothing
            For Each Method As MethodInfo In Current.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                If Not String.Equals(Method.Name, Method_Name, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim Count As Integer = Method.GetParameters().Length
                If Best Is Nothing Then
                    Best = Method
                Else
                    Dim Best_Count As Integer = Best.GetParameters().Length
                    If (Count <= 3 AndAlso (Best_Count > 3 OrElse Count > Best_Count)) Then Best = Method
                End If
            Next
            If Best IsNot Nothing Then Return Best
            Current = Current.BaseType
        Loop
        Return Nothing
    End Function

    Private Shared Function Convert_Argument(ByVal Value As Object, ByVal Target As Type) As Object
        If Target Is GetType(Object) Then Return Value
        If Value Is Nothing OrElse IsDBNull(Value) Then
            If Target Is GetType(String) Then Return ""
            If Target.IsValueType Then Return Activator.CreateInstance(Target)
            Return Nothing
        End If
        If Target.IsInstanceOfType(Value) Then Return Value
        If Target Is GetType(String) Then Return Value_Text(Value)
        Try
            If Target.IsEnum Then Return [Enum].ToObject(Target, Convert.ToInt64(Value))
            If TypeOf Value Is String AndAlso Target.IsValueType AndAlso CStr(Value).Trim.Length = 0 Then Return Activator.CreateInstance(Target)
            Return Convert.ChangeType(Value, Target)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
            Return If(Target.IsValueType, Activator.CreateInstance(Target), Nothing)
        End Try
    End Function

    ''' <summary>A choice made by the user: a failure is told in a message.</summary>
    Private Sub Choose_From_Screen(ByVal Row_Index As Integer)
        Try
            Choose_Row(Row_Index)
        Catch ex As Exception
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Events"

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Not M_Loaded Then Load_Data()
        ActiveControl = txt_Filter
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Escape Then
            e.Handled = True
            Close()
        End If
    End Sub

    Private Sub txt_Filter_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Filter.TextChanged
        Apply_Filter()
    End Sub

    Private Sub txt_Filter_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Filter.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            If M_Shown.Rows.Count = 1 Then Choose_From_Screen(0) Else dgv_Search.Focus()
        ElseIf e.KeyCode = Keys.Down Then
            e.Handled = True
            dgv_Search.Focus()
        End If
    End Sub

    Private Sub cbo_Filter_Column_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbo_Filter_Column.SelectedIndexChanged
        Apply_Filter()
    End Sub

    Private Sub Combo_Filter_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Apply_Filter()
    End Sub

    Private Sub btn_Filter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Filter.Click
        Apply_Filter()
    End Sub

    Private Sub dgv_Search_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgv_Search.CellDoubleClick
        If e.RowIndex >= 0 Then Choose_From_Screen(e.RowIndex)
    End Sub

    Private Sub dgv_Search_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgv_Search.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Choose_From_Screen(-1)
        End If
    End Sub

    Private Sub btn_Select_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Select.Click
        Choose_From_Screen(-1)
    End Sub

    Private Sub btn_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Close.Click
        Close()
    End Sub

#End Region

    ''' <summary>An entry of the filter column list.</summary>
    Private Class Filter_Item
        Public ReadOnly Index As Integer
        Public ReadOnly Caption As String

        Public Sub New(ByVal Index As Integer, ByVal Caption As String)
            Me.Index = Index
            Me.Caption = Caption
        End Sub

        Public Overrides Function ToString() As String
            Return Caption
        End Function
    End Class

End Class
