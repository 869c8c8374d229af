''' <summary>
''' The registration form of the regiao table. Its boxes are named after the columns search_setting
''' lists for the table (Txt_Id, Txt_Sigla, Txt_Descricao, Chk_Ativo); the toolbar saves, deletes,
''' starts a new record and searches through Mod_Query and the search window, and
''' Clas_Objetos.Rule_Button_Registration_Default sets its buttons after each action.
''' </summary>
Public Class Frm_Regiao
    Inherits Form

    ''' <summary>
    ''' This one table name drives decimal formatting, saving, deleting, loading and the search
    ''' window, so every field below must be named after a column of that table.
    ''' </summary>
    Private Const Table_Name As String = "regiao"

    ''' <summary>
    ''' The box starts at "0", which the Id property reads as a new record;
    ''' Rule_Button_Registration_Default also puts "0" back on New, Cancel and Delete.
    ''' </summary>
    Private ReadOnly Txt_Id As New TextBox With {.Name = "Txt_Id", .Text = "0"}
    Private ReadOnly Txt_Sigla As New TextBox With {.Name = "Txt_Sigla", .MaxLength = 10}
    Private ReadOnly Txt_Descricao As New TextBox With {.Name = "Txt_Descricao", .MaxLength = 100, .Width = 260}
    Private ReadOnly Chk_Ativo As New CheckBox With {.Name = "Chk_Ativo", .Text = "Ativo", .Checked = True}
    Private ReadOnly Tsp_Cadastro As New ToolStrip With {.Name = "Tsp_Cadastro"}
    ''' <summary>
    ''' Rule_Button_Registration_Default finds these buttons by caption (lowercased, "&amp;"
    ''' removed, substring match), not by Name, so changing a caption can hide a button from it.
    ''' </summary>
    Private WithEvents Tsb_Novo As New ToolStripButton("&Novo") With {.Name = "Tsb_Novo"}
    Private WithEvents Tsb_Salvar As New ToolStripButton("&Salvar") With {.Name = "Tsb_Salvar"}
    Private WithEvents Tsb_Excluir As New ToolStripButton("&Excluir") With {.Name = "Tsb_Excluir"}
    Private WithEvents Tsb_Localizar As New ToolStripButton("&Localizar") With {.Name = "Tsb_Localizar"}
    Private WithEvents Tsb_Fechar As New ToolStripButton("&Fechar") With {.Name = "Tsb_Fechar"}
    Private ReadOnly Sts_Barra_Situacao As New StatusStrip With {.Name = "Sts_Barra_Situacao"}

    Public Sub New()
        Name = "Frm_Regiao"
        Text = "Cadastro de Regiões"
        ClientSize = New Size(420, 200)
        KeyPreview = True
        Tsp_Cadastro.Items.AddRange(New ToolStripItem() {Tsb_Novo, Tsb_Salvar, Tsb_Excluir, Tsb_Localizar, Tsb_Fechar})
        Sts_Barra_Situacao.Items.Add(New ToolStripStatusLabel With {.Name = "Tssl_Data_Cadastro"})
        Sts_Barra_Situacao.Items.Add(New ToolStripStatusLabel With {.Name = "Tssl_Usuario_Data"})
        Dim Layout As New TableLayoutPanel With {.Name = "Pnl_Campos", .Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
        Add_Row(Layout, "Código", Txt_Id)
        Add_Row(Layout, "Sigla", Txt_Sigla)
        Add_Row(Layout, "Descrição", Txt_Descricao)
        Add_Row(Layout, "", Chk_Ativo)
        Controls.Add(Layout)
        Controls.Add(Tsp_Cadastro)
        Controls.Add(Sts_Barra_Situacao)
        ' Txt_Id is not WithEvents, so its Leave handler is attached here rather than with
        ' Handles.
        AddHandler Txt_Id.Leave, AddressOf Txt_Id_Leave
    End Sub

    ''' <summary>
    ''' With ColumnCount 2 the panel fills left to right, so each call puts the caption in column 0
    ''' and the field in column 1; an empty caption still takes a cell and keeps the check box in
    ''' the field column.
    ''' </summary>
    Private Shared Sub Add_Row(ByVal Layout As TableLayoutPanel, ByVal Caption As String, ByVal Field As Control)
        Layout.Controls.Add(New Label With {.Text = Caption, .AutoSize = True, .Anchor = AnchorStyles.Left})
        Layout.Controls.Add(Field)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' With Txt_Id at "0", the search rule leaves Save and Delete disabled when the form first
        ' opens.
        Clas_Objetos.Set_Format_Field_Decimal(Me, Table_Name)
        Clas_Objetos.Rule_Button_Registration_Default(Me, Tsp_Cadastro, Clas_Objetos.CO_Rule_Search)
    End Sub

    Private ReadOnly Property Id As Double
        Get
            ' "12" gives 12, while "" or "abc" gives 0, the value every caller treats as no
            ' record.
            Return If(IsNumeric(Txt_Id.Text), CDbl(Txt_Id.Text), 0)
        End Get
    End Property

    Private Sub Tsb_Novo_Click(sender As Object, e As EventArgs) Handles Tsb_Novo.Click
        ' The button's own caption is passed as the rule, so one click acts as New or Cancel
        ' depending on what the button shows. New clears the form and turns Save on; Cancel
        ' restores Search, Close and Txt_Id. The caption is then swapped.
        Clas_Objetos.Rule_Button_Registration_Default(Me, Tsp_Cadastro, Tsb_Novo.Text)
        If Txt_Sigla.CanFocus Then Txt_Sigla.Focus()
    End Sub

    Private Sub Tsb_Salvar_Click(sender As Object, e As EventArgs) Handles Tsb_Salvar.Click
        ' Only a result of 1 counts as saved. The id box is re-enabled after the rule call because
        ' New disabled it.
        If Mod_Query.Save(Me, Table_Name, Id) = 1 Then
            Clas_Objetos.Rule_Button_Registration_Default(Me, Tsp_Cadastro, Clas_Objetos.CO_Rule_Save)
            Txt_Id.Enabled = True
        End If
    End Sub

    Private Sub Tsb_Excluir_Click(sender As Object, e As EventArgs) Handles Tsb_Excluir.Click
        ' On a successful delete the rule clears the form, sets the id to "0" and disables Save
        ' and Delete.
        If Mod_Query.Exclude(Me, Table_Name, Id) Then Clas_Objetos.Rule_Button_Registration_Default(Me, Tsp_Cadastro, Clas_Objetos.CO_Rule_Delete)
    End Sub

    Private Sub Tsb_Localizar_Click(sender As Object, e As EventArgs) Handles Tsb_Localizar.Click
        ' "Localizar_Regiao" names the public method below as the call-back, so renaming that
        ' method means changing this string too.
        Clas_Pesquisa.Search_Table_Dinamic(Me, "Localizar_Regiao", Table_Name, "", "", Nothing, "", Mod_Search_Setting.SS_Visible_Search, False, False)
    End Sub

    Private Sub Tsb_Fechar_Click(sender As Object, e As EventArgs) Handles Tsb_Fechar.Click
        Close()
    End Sub

    ''' <summary>Loads the record whose id was typed.</summary>
    Private Sub Txt_Id_Leave(sender As Object, e As EventArgs)
        ' Leaving the box with 0, blank or non-numeric text loads nothing.
        If Id > 0 Then Localizar_Regiao(Id)
    End Sub

    ''' <summary>The search window's call-back: loads the chosen record into the form.</summary>
    Public Sub Localizar_Regiao(ByVal Id_Regiao As Object)
        Dim Fields() As Control = Clas_Objetos.Get_Fields_Control(Me, Table_Name, Mod_Search_Setting.SS_Control)
        ' CDbl throws if the search window passes a value that is not numeric.
        Mod_Query.Search(Me, Fields, Table_Name, CDbl(Id_Regiao), "")
        ' Save and Delete are enabled only if the loaded record leaves an id above 0 in Txt_Id.
        Clas_Objetos.Rule_Button_Registration_Default(Me, Tsp_Cadastro, Clas_Objetos.CO_Rule_Search)
    End Sub

End Class
