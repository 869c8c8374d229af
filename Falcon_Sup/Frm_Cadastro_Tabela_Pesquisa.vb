''' <summary>
''' Edits the search settings (table `search_setting`) of a table of a schema. Clas_Pesquisa opens
''' it with the schema when a table has no search columns configured. The user picks the table
''' (or view) of the schema, sees one row per column read from information_schema with its
''' settings, and saves them: which columns the search shows (visible_search) and the grids show
''' (visible_grid), their friendly names, order, alignment (E, C, D), filter flags, control,
''' required and dependency flags and control type. The rows are written under the schema key the
''' lookups use: the schema, or Tables_Prefix for every schema whose name holds it.
''' The controls are found by name: cbo_Table, dgv_Columns (its columns are named after the
''' search_setting columns), btn_Save, btn_Close, lbl_Status.
''' </summary>
Public Class Frm_Cadastro_Tabela_Pesquisa
    Inherits Form

    Private ReadOnly lbl_Schema As New Label
    Private ReadOnly lbl_Table As New Label
    Private WithEvents cbo_Table As New ComboBox
    Private ReadOnly pnl_Top As New FlowLayoutPanel
    Private ReadOnly dgv_Columns As New DataGridView
    Private ReadOnly pnl_Bottom As New Panel
    Private ReadOnly lbl_Status As New Label
    Private WithEvents btn_Save As New Button
    Private WithEvents btn_Close As New Button

    Private ReadOnly M_Schema_Name As String
    Private M_Table_Name As String = ""
    Private M_Filling As Boolean
    Private M_Loaded As Boolean

    ''' <summary>Raised after the settings of a table were saved (the search settings loaded in memory are then out of date).</summary>
    Public Event Saved As EventHandler

    ''' <summary>The schema whose tables are configured.</summary>
    Public ReadOnly Property Schema_Name As String
        Get
            Return M_Schema_Name
        End Get
    End Property

    ''' <summary>The `schema_name` the rows are written under: Tables_Prefix for a schema that holds it, else the schema.</summary>
    Public Property Setting_Schema_Name As String

    ''' <summary>The schema that holds table `search_setting` (the connected one unless set).</summary>
    Public Property Setting_Database As String = ""

    ''' <summary>The table shown; setting it loads its columns.</summary>
    Public Property Table_Name As String
        Get
            Return M_Table_Name
        End Get
        Set(ByVal Value As String)
            Load_Columns(If(Value, "").Replace("`", "").Trim)
        End Set
    End Property

    ''' <summary>The status line (what was loaded or saved, or why it failed).</summary>
    Public ReadOnly Property Status As String
        Get
            Return lbl_Status.Text
        End Get
    End Property

    Public Sub New(ByVal Schema_Name As String, Optional ByVal Table_Name As String = "")
        M_Schema_Name = Mod_Hand.Schema_Or_Connected(Schema_Name)
        M_Table_Name = If(Table_Name, "").Replace("`", "").Trim
        Dim Prefix As String = If(Clas_Main.Tables_Prefix, "")
        Setting_Schema_Name = If(Prefix.Length > 0 AndAlso M_Schema_Name.Contains(Prefix), Prefix, M_Schema_Name)

        Name = "Frm_Cadastro_Tabela_Pesquisa"
        Text = "Configuração de pesquisa: " & M_Schema_Name
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(960, 480)
        MinimizeBox = False
        ShowInTaskbar = False

        lbl_Schema.Name = "lbl_Schema"
        lbl_Schema.AutoSize = True
        lbl_Schema.Margin = New Padding(3, 7, 12, 3)
        lbl_Schema.Text = "Schema: " & M_Schema_Name
        lbl_Table.Name = "lbl_Table"
        lbl_Table.AutoSize = True
        lbl_Table.Margin = New Padding(3, 7, 3, 3)
        lbl_Table.Text = "Tabela:"
        cbo_Table.Name = "cbo_Table"
        cbo_Table.DropDownStyle = ComboBoxStyle.DropDownList
        cbo_Table.Width = 320
        pnl_Top.Name = "pnl_Top"
        pnl_Top.Dock = DockStyle.Top
        pnl_Top.AutoSize = True
        pnl_Top.WrapContents = False
        pnl_Top.Controls.AddRange(New Control() {lbl_Schema, lbl_Table, cbo_Table})

        dgv_Columns.Name = "dgv_Columns"
        dgv_Columns.Dock = DockStyle.Fill
        dgv_Columns.AllowUserToAddRows = False
        dgv_Columns.AllowUserToDeleteRows = False
        dgv_Columns.RowHeadersVisible = False
        dgv_Columns.Columns.Add(Text_Column("column_name", "Coluna", True))
        dgv_Columns.Columns.Add(Text_Column("data_type", "Tipo de dado", True))
        dgv_Columns.Columns.Add(Check_Column("visible_search", "Pesquisa"))
        dgv_Columns.Columns.Add(Check_Column("visible_grid", "Grade"))
        dgv_Columns.Columns.Add(Text_Column("column_friend", "Nome amigável", False))
        dgv_Columns.Columns.Add(Text_Column("order", "Ordem", False))
        dgv_Columns.Columns.Add(Text_Column("alignment", "Alinhamento (E/C/D)", False))
        dgv_Columns.Columns.Add(Check_Column("filter", "Filtro"))
        dgv_Columns.Columns.Add(Check_Column("combo_filter", "Filtro combo"))
        dgv_Columns.Columns.Add(Check_Column("control", "Controle"))
        dgv_Columns.Columns.Add(Check_Column("required", "Obrigatório"))
        dgv_Columns.Columns.Add(Check_Column("dependency", "Dependência"))
        dgv_Columns.Columns.Add(Text_Column("type", "Objeto", False))
        dgv_Columns.Columns.Add(Check_Column("prefix", "Prefixo"))
        dgv_Columns.Columns("column_friend").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        lbl_Status.Name = "lbl_Status"
        btn_Save.Name = "btn_Save"
        btn_Save.Text = "Salvar"
        btn_Close.Name = "btn_Close"
        btn_Close.Text = "Fechar"
        pnl_Bottom.Name = "pnl_Bottom"
        Lay_Bottom_Bar(pnl_Bottom, lbl_Status, btn_Save, btn_Close)

        Controls.AddRange(New Control() {dgv_Columns, pnl_Top, pnl_Bottom})
        CancelButton = btn_Close
    End Sub

    Private Shared Function Text_Column(ByVal Name As String, ByVal Header As String, ByVal Read_Only As Boolean) As DataGridViewColumn
        Return New DataGridViewTextBoxColumn With {.Name = Name, .HeaderText = Header, .ReadOnly = Read_Only, .SortMode = DataGridViewColumnSortMode.NotSortable}
    End Function

    Private Shared Function Check_Column(ByVal Name As String, ByVal Header As String) As DataGridViewColumn
        Return New DataGridViewCheckBoxColumn With {.Name = Name, .HeaderText = Header, .Width = 70}
    End Function

    ''' <summary>The search_setting table, `database`.`search_setting`.</summary>
    Private Function Setting_Table() As String
        Return Quote_Name(Mod_Hand.Schema_Or_Connected(Setting_Database)) & ".`search_setting`"
    End Function

#Region "Loading"

    ''' <summary>Lists the tables and views of the schema, and loads the table given (the window does it when it loads, once).</summary>
    Public Sub Load_Tables()
        M_Loaded = True
        M_Filling = True
        cbo_Table.Items.Clear()
        Try
            Dim Tables As DataTable = Read_Table(Run_Command("SELECT `TABLE_NAME` FROM `information_schema`.`TABLES` WHERE `TABLE_SCHEMA` = ? ORDER BY `TABLE_NAME`", M_Schema_Name))
            For Each Row As DataRow In Tables.Rows
                cbo_Table.Items.Add(Value_Text(Row(0)))
            Next
            lbl_Status.Text = cbo_Table.Items.Count & " tabela(s) em " & M_Schema_Name
        Catch ex As Exception
            lbl_Status.Text = "Erro: " & ex.Message
        End Try
        M_Filling = False
        If M_Table_Name.Length > 0 Then Load_Columns(M_Table_Name)
    End Sub

    ''' <summary>
    ''' Shows one row per column of the table, with its saved settings. A column without settings
    ''' gets its comment (or name) as friendly name, its position as order, an alignment after its
    ''' type; when the table has no settings at all every column starts shown and filtered.
    ''' </summary>
    Public Sub Load_Columns(ByVal Table_Name As String)
        M_Table_Name = If(Table_Name, "").Replace("`", "").Trim
        M_Filling = True
        Dim Index As Integer = -1
        For Item As Integer = 0 To cbo_Table.Items.Count - 1
            If String.Equals(CStr(cbo_Table.Items(Item)), M_Table_Name, StringComparison.OrdinalIgnoreCase) Then Index = Item
        Next
        If Index < 0 AndAlso M_Table_Name.Length > 0 Then Index = cbo_Table.Items.Add(M_Table_Name)
        cbo_Table.SelectedIndex = Index
        M_Filling = False

        dgv_Columns.Rows.Clear()
        If M_Table_Name.Length = 0 Then Return
        Try
            Dim Columns As DataTable = Read_Table(Run_Command("SELECT `COLUMN_NAME`, `DATA_TYPE`, `COLUMN_COMMENT`, `ORDINAL_POSITION` FROM `information_schema`.`COLUMNS` " &
                                                              "WHERE `TABLE_SCHEMA` = ? AND `TABLE_NAME` = ? ORDER BY `ORDINAL_POSITION`", M_Schema_Name, M_Table_Name))
            Dim Settings As New DataTable
            Try
                Settings = Read_Table(Run_Command("SELECT * FROM " & Setting_Table() & " WHERE `schema_name` = ? AND `table_name` = ? ORDER BY `order`, `id`", Setting_Schema_Name, M_Table_Name))
            Catch ex As Exception
                lbl_Status.Text = "Sem configurações: " & ex.Message
            End Try
            Dim Configured As Boolean = Settings.Rows.Count > 0

            For Each Column As DataRow In Columns.Rows
                Dim Column_Name As String = Value_Text(Column("COLUMN_NAME"))
                Dim Data_Type As String = Value_Text(Column("DATA_TYPE")).ToLower
                Dim Comment As String = Value_Text(Column("COLUMN_COMMENT")).Trim
                Dim Setting As DataRow = Nothing
                For Each Row As DataRow In Settings.Rows
                    If String.Equals(Value_Text(Row("column_name")), Column_Name, StringComparison.OrdinalIgnoreCase) Then Setting = Row
                Next
                Dim Cells As DataGridViewRow = dgv_Columns.Rows(dgv_Columns.Rows.Add())
                Cells.Cells("column_name").Value = Column_Name
                Cells.Cells("data_type").Value = Data_Type
                If Setting Is Nothing Then
                    Cells.Cells("visible_search").Value = Not Configured
                    Cells.Cells("visible_grid").Value = Not Configured
                    Cells.Cells("column_friend").Value = If(Comment.Length > 0, Comment, Column_Name)
                    Cells.Cells("order").Value = CStr(Column("ORDINAL_POSITION"))
                    Cells.Cells("alignment").Value = Default_Alignment(Data_Type)
                    Cells.Cells("filter").Value = Not Configured
                    Cells.Cells("combo_filter").Value = False
                    Cells.Cells("control").Value = False
                    Cells.Cells("required").Value = False
                    Cells.Cells("dependency").Value = False
                    Cells.Cells("type").Value = Default_Object_Type(Data_Type)
                    Cells.Cells("prefix").Value = False
                Else
                    For Each Flag As String In New String() {"visible_search", "visible_grid", "filter", "combo_filter", "control", "required", "dependency", "prefix"}
                        Cells.Cells(Flag).Value = Flag_Value(Setting(Flag))
                    Next
                    Cells.Cells("column_friend").Value = Value_Text(Setting("column_friend"))
                    Cells.Cells("order").Value = Value_Text(Setting("order"))
                    Cells.Cells("alignment").Value = Value_Text(Setting("alignment"))
                    Cells.Cells("type").Value = Value_Text(Setting("type"))
                End If
            Next
            lbl_Status.Text = Columns.Rows.Count & " coluna(s) de " & M_Table_Name & If(Configured, "", " (sem configuração de pesquisa)")
        Catch ex As Exception
            lbl_Status.Text = "Erro: " & ex.Message
        End Try
    End Sub

    Private Shared Function Flag_Value(ByVal Value As Object) As Boolean
        If Value Is Nothing OrElse IsDBNull(Value) Then Return False
        If TypeOf Value Is Boolean Then Return CBool(Value)
        Dim Number As Double
        Return Double.TryParse(Value_Text(Value), Number) AndAlso Number <> 0
    End Function

    ''' <summary>Numbers to the right, dates centred, the rest to the left.</summary>
    Private Shared Function Default_Alignment(ByVal Data_Type As String) As String
        Select Case Data_Type
            Case "tinyint", "smallint", "mediumint", "int", "integer", "bigint", "decimal", "numeric", "float", "double", "real"
                Return "D"
            Case "date", "datetime", "timestamp", "time", "year"
                Return "C"
            Case Else
                Return "E"
        End Select
    End Function

    ''' <summary>The control prefix the registration forms name a column's control with (txt, chk, dtp, pbx, pcbx).</summary>
    Private Shared Function Default_Object_Type(ByVal Data_Type As String) As String
        Select Case Data_Type
            Case "bit"
                Return "chk"
            Case "date", "datetime", "timestamp"
                Return "dtp"
            Case "blob"
                Return "pbx"
            Case "longblob", "mediumblob"
                Return "pcbx"
            Case Else
                Return "txt"
        End Select
    End Function

#End Region

#Region "Saving"

    ''' <summary>
    ''' Replaces the search_setting rows of the table with one row per column shown, in one
    ''' transaction. False (and the reason in Status) when no table is chosen or the server refuses.
    ''' </summary>
    Public Function Save() As Boolean
        dgv_Columns.EndEdit()
        If M_Table_Name.Length = 0 Then
            lbl_Status.Text = "Escolha a tabela."
            Return False
        End If
        Dim Started As Boolean = False
        Try
            Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")
            Started = True
            Run_Command("DELETE FROM " & Setting_Table() & " WHERE `schema_name` = ? AND `table_name` = ?", Setting_Schema_Name, M_Table_Name)
            For Each Row As DataGridViewRow In dgv_Columns.Rows
                Dim Order As Integer
                If Not Integer.TryParse(Value_Text(Row.Cells("order").Value).Trim, Order) Then Order = Row.Index + 1
                Dim Alignment As String = Value_Text(Row.Cells("alignment").Value).Trim.ToUpper
                Alignment = If(Alignment.StartsWith("C"), "C", If(Alignment.StartsWith("D"), "D", "E"))
                Run_Command("INSERT INTO " & Setting_Table() & " (`schema_name`, `prefix`, `table_name`, `column_name`, `column_friend`, `type`, `alignment`, " &
                            "`filter`, `order`, `visible_grid`, `visible_search`, `control`, `required`, `dependency`, `combo_filter`) " &
                            "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                            Setting_Schema_Name, Checked(Row, "prefix"), M_Table_Name, Value_Text(Row.Cells("column_name").Value),
                            Value_Text(Row.Cells("column_friend").Value).Trim, Value_Text(Row.Cells("type").Value).Trim, Alignment,
                            Checked(Row, "filter"), Order, Checked(Row, "visible_grid"), Checked(Row, "visible_search"),
                            Checked(Row, "control"), Checked(Row, "required"), Checked(Row, "dependency"), Checked(Row, "combo_filter"))
            Next
            Clas_MySQL.Adodb_Connection.Execute("COMMIT")
            lbl_Status.Text = "Configuração de " & M_Table_Name & " salva (" & dgv_Columns.Rows.Count & " coluna(s))."
        Catch ex As Exception
            If Started Then
                Try
                    Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
                Catch
                End Try
            End If
            lbl_Status.Text = "Erro: " & ex.Message
            Return False
        End Try
        RaiseEvent Saved(Me, EventArgs.Empty)
        Return True
    End Function

    Private Shared Function Checked(ByVal Row As DataGridViewRow, ByVal Column As String) As Integer
        Return If(Flag_Value(Row.Cells(Column).Value), 1, 0)
    End Function

#End Region

#Region "Events"

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Not M_Loaded Then Load_Tables()
    End Sub

    Private Sub cbo_Table_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbo_Table.SelectedIndexChanged
        If M_Filling OrElse cbo_Table.SelectedIndex < 0 Then Return
        Load_Columns(CStr(cbo_Table.SelectedItem))
    End Sub

    Private Sub btn_Save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Save.Click
        Save()
    End Sub

    Private Sub btn_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Close.Click
        Close()
    End Sub

#End Region

End Class
