''' <summary>
''' Shows the audit history of one record: the rows of table `auditoria` of the audit schema
''' (setting integracao.bd.auditoria, Clas_Main.Integracao.BD_Audit_Nss; the connected schema when
''' it is blank) kept for the schema, table and id of the record, oldest first. Each row tells when,
''' which operation (INSERT, UPDATE, DELETE), which user, and what changed.
''' Clas_Pad_Pesq shows it with ShowDialog(owner). The controls are found by name: lbl_Title,
''' dgv_Audit, lbl_Status, btn_Close.
''' </summary>
Public Class Frm_Visualiza_Auditoria
    Inherits Form

    Private ReadOnly lbl_Title As New Label
    Private ReadOnly dgv_Audit As New DataGridView
    Private ReadOnly pnl_Bottom As New Panel
    Private ReadOnly lbl_Status As New Label
    Private WithEvents btn_Close As New Button

    Private ReadOnly M_Schema_Name As String
    Private ReadOnly M_Table_Name As String
    Private ReadOnly M_Id As Double
    Private M_Rows As New DataTable
    Private M_Loaded As Boolean

    ''' <summary>Schema of the audited record.</summary>
    Public ReadOnly Property Schema_Name As String
        Get
            Return M_Schema_Name
        End Get
    End Property

    ''' <summary>Table of the audited record, without backticks.</summary>
    Public ReadOnly Property Table_Name As String
        Get
            Return M_Table_Name
        End Get
    End Property

    ''' <summary>Id of the audited record.</summary>
    Public ReadOnly Property Id As Double
        Get
            Return M_Id
        End Get
    End Property

    ''' <summary>The schema that holds table `auditoria`.</summary>
    Public Property Audit_Schema_Name As String

    ''' <summary>The audit rows shown (empty before loading).</summary>
    Public ReadOnly Property Audit_Rows As DataTable
        Get
            Return M_Rows
        End Get
    End Property

    ''' <summary>The status line (how many rows, or why none could be read).</summary>
    Public ReadOnly Property Status As String
        Get
            Return lbl_Status.Text
        End Get
    End Property

    Public Sub New(ByVal Schema_Name As String, ByVal Table_Name As String, ByVal Id As Double)
        M_Schema_Name = Mod_Hand.Schema_Or_Connected(Schema_Name)
        M_Table_Name = If(Table_Name, "").Replace("`", "").Trim
        M_Id = Id
        Audit_Schema_Name = Mod_Hand.Schema_Or_Connected(Clas_Main.Integracao.BD_Audit_Nss)

        Name = "Frm_Visualiza_Auditoria"
        Text = "Auditoria"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(820, 400)
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False

        lbl_Title.Name = "lbl_Title"
        lbl_Title.Dock = DockStyle.Top
        lbl_Title.Height = 28
        lbl_Title.TextAlign = ContentAlignment.MiddleLeft
        lbl_Title.Font = New Font(Font, FontStyle.Bold)
        lbl_Title.Text = "Auditoria: " & M_Table_Name & " - Registro: " & M_Id

        dgv_Audit.Name = "dgv_Audit"
        dgv_Audit.Dock = DockStyle.Fill
        dgv_Audit.ReadOnly = True
        dgv_Audit.AllowUserToAddRows = False
        dgv_Audit.AllowUserToDeleteRows = False
        dgv_Audit.RowHeadersVisible = False
        dgv_Audit.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgv_Audit.AutoGenerateColumns = False
        dgv_Audit.Columns.Add(Grid_Column("dt_operacao", "Data/hora", 130, DataGridViewContentAlignment.MiddleCenter))
        dgv_Audit.Columns.Add(Grid_Column("operacao", "Operação", 80, DataGridViewContentAlignment.MiddleCenter))
        dgv_Audit.Columns.Add(Grid_Column("id_usuario", "Id usuário", 70, DataGridViewContentAlignment.MiddleRight))
        dgv_Audit.Columns.Add(Grid_Column("ds_usuario", "Usuário", 140, DataGridViewContentAlignment.MiddleLeft))
        dgv_Audit.Columns.Add(Grid_Column("ds_alteracao", "Alteração", 300, DataGridViewContentAlignment.MiddleLeft))
        dgv_Audit.Columns("dt_operacao").DefaultCellStyle.Format = "dd/MM/yyyy HH:mm:ss"
        dgv_Audit.Columns("ds_alteracao").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        lbl_Status.Name = "lbl_Status"
        btn_Close.Name = "btn_Close"
        btn_Close.Text = "Fechar"
        pnl_Bottom.Name = "pnl_Bottom"
        Lay_Bottom_Bar(pnl_Bottom, lbl_Status, btn_Close)

        Controls.AddRange(New Control() {dgv_Audit, lbl_Title, pnl_Bottom})
        CancelButton = btn_Close
    End Sub

    Private Shared Function Grid_Column(ByVal Name As String, ByVal Header As String, ByVal Width As Integer, ByVal Alignment As DataGridViewContentAlignment) As DataGridViewColumn
        Dim Column As New DataGridViewTextBoxColumn With {.Name = Name, .DataPropertyName = Name, .HeaderText = Header, .Width = Width}
        Column.DefaultCellStyle.Alignment = Alignment
        Return Column
    End Function

    ''' <summary>Reads the audit rows of the record into the grid (the window does it when it loads, once).</summary>
    Public Sub Load_Audit()
        M_Loaded = True
        Try
            M_Rows = Read_Table(Run_Command("SELECT `id`, `dt_operacao`, `operacao`, `id_usuario`, `ds_usuario`, `ds_alteracao` FROM " &
                                            Quote_Name(Audit_Schema_Name) & ".`auditoria` " &
                                            "WHERE `schema_name` = ? AND `table_name` = ? AND `id_registro` = ? ORDER BY `dt_operacao`, `id`",
                                            M_Schema_Name, M_Table_Name, CLng(M_Id)))
            lbl_Status.Text = If(M_Rows.Rows.Count = 0, "Nenhum registro de auditoria.", M_Rows.Rows.Count & " registro(s) de auditoria.")
        Catch ex As Exception
            M_Rows = New DataTable
            lbl_Status.Text = "Auditoria indisponível: " & ex.Message
        End Try
        dgv_Audit.DataSource = M_Rows
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Not M_Loaded Then Load_Audit()
    End Sub

    Private Sub btn_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Close.Click
        Close()
    End Sub

End Class
