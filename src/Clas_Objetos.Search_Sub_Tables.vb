' Shared helpers on the partial class Clas_Objetos that tie form controls to lookup ("sub")
' tables. Picker clicks go to Clas_Pesquisa.Search_Table_Dinamic, while focus-loss and navigation
' buttons go to Search_Sub_Table_Default. Fill_Fields_Value_Default loads a default row when the
' key box is empty. Each entry point works out the table and schema from control names: it
' normalizes the sender's name, may swap in a table that Mod_Structure_Table reports as referenced
' by the form's column (trying the form name, then its "_del" and "_dlo" variants), and picks a
' schema from name fragments. Other helpers set toolbar and status-bar states and write values
' into TextBoxes found by name.
Imports System.Data.OleDb
Imports ADODB
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Mod_Hand
Imports GemBox.Spreadsheet

Partial Public Class Clas_Objetos

#Region "[Declaração de Variáveis]"

#Region "[Estruturas para Classes - Objetos]"

#End Region

#Region "[Control Sub_Table]"

    ''' <summary>
    ''' Puts a toolbar into "new record" mode. Only the buttons whose text matches the new, cancel,
    ''' save or close rule constants stay on screen, and every separator is hidden. Items that are
    ''' neither buttons nor separators are left as they are.
    ''' </summary>
    Public Shared Sub Rule_Inicialize_Tools_Bars_Set_New(ByRef Tools_Bars As ToolStrip)

        Dim ToolStripButton_Name As String = String.Empty

        For Each Tool_Object In Tools_Bars.Items

            If TypeOf Tool_Object Is ToolStripButton Then

                ' A ToolStripButton's ToString returns its Text. Lowercasing it and dropping "&"
                ' removes the mnemonic marker, so "&X" compares as "x".
                ToolStripButton_Name = Tool_Object.ToString.ToLower.Replace("&", "")

                If ToolStripButton_Name <> CO_Rule_New _
                    AndAlso ToolStripButton_Name <> CO_Rule_Cancel _
                    AndAlso ToolStripButton_Name <> CO_Rule_Save _
                    AndAlso ToolStripButton_Name <> CO_Rule_Close _
                    Then

                    ' Checking Visible before setting it avoids redundant property writes on
                    ' buttons that are already hidden.
                    If CType(Tool_Object, ToolStripButton).Visible = True Then
                        CType(Tool_Object, ToolStripButton).Visible = False
                    End If

                Else

                    ' Enabled is forced on only when a hidden rule button is being revealed. A
                    ' rule button that was already visible keeps its current Enabled state.
                    If CType(Tool_Object, ToolStripButton).Visible = False Then
                        CType(Tool_Object, ToolStripButton).Visible = True
                        CType(Tool_Object, ToolStripButton).Enabled = True
                    End If

                End If

            ElseIf TypeOf Tool_Object Is ToolStripSeparator Then

                CType(Tool_Object, ToolStripSeparator).Visible = False

            End If

        Next

    End Sub

    ''' <summary>
    ''' Fills the status-bar labels from the current record of an ADODB recordset. That recordset
    ''' must expose a "dt_cadastro" field, plus whatever User_Last_Movement_ToolStripStatusLabel
    ''' reads from it.
    ''' </summary>
    Public Shared Sub Set_StatusBars_ToolStripStatusLabel(ByRef Control_Owner As Control, ByRef Adodb_RecordSet As Recordset)

        'Variáveis de Retorno
        Dim Date_Record_Register As Date

        'Captura a Data_Cadastro
        Date_Record_Register = IIf(IsDBNull(Adodb_RecordSet.Fields("dt_cadastro").Value), "1900-01-01", Adodb_RecordSet.Fields("dt_cadastro").Value)

        ' Controls.Find with True searches all nested containers for controls named
        ' "Sts_Barra_Situacao". The loop below acts only on matches that are StatusStrips.
        Dim Controls_Group = Control_Owner.Controls
        Dim Controls_Group_Search() As Control = Nothing
        Controls_Group_Search = Controls_Group.Find("Sts_Barra_Situacao", True)

        For Each Control_Operation In Controls_Group_Search

            If TypeOf Control_Operation Is StatusStrip Then

                ' Labels are matched by substring of their lowercased name, so any label whose
                ' name contains the key is updated. A null dt_cadastro falls back to 1900-01-01
                ' and shows as "01/01/1900".
                For x = 0 To CType(Control_Operation, StatusStrip).Items.Count - 1

                    If TypeOf CType(Control_Operation, StatusStrip).Items(x) Is ToolStripStatusLabel Then

                        If CType(Control_Operation, StatusStrip).Items(x).Name.ToLower.Contains("tssl_data_cadastro") Then

                            CType(Control_Operation, StatusStrip).Items(x).Text = "Cadastrado em: " & Format(Date_Record_Register, "dd/MM/yyyy")

                        ElseIf CType(Control_Operation, StatusStrip).Items(x).Name.ToLower.Contains("tssl_usuario_data") Then

                            ' The user/date label is filled by a separate helper that receives the
                            ' same recordset.
                            User_Last_Movement_ToolStripStatusLabel(CType(Control_Operation, StatusStrip).Items(x), Adodb_RecordSet)

                        End If

                    End If

                Next

            End If

        Next

    End Sub

#Region "[Search Sub_Tables]"

#Region "[Fill Fields Value Default]"

    ''' <summary>
    ''' Puts the id of a default active row into an empty key control and then loads the related
    ''' fields. Fields(0) must be a TextBox, because its name supplies the column used for the
    ''' referenced-table lookup.
    ''' </summary>
    Public Shared Sub Fill_Fields_Value_Default(ByRef sender As Object, ByRef Fields() As Control, Optional ByRef Form_Owner As Form = Nothing, Optional Schema_Name As String = "")

        Dim Sub_Table_Name As String = String.Empty
        Dim Form_Name As String = String.Empty
        Dim Sub_Table_Name_Conditional As String = String.Empty
        Dim Column_Name As String = String.Empty

        'Normaliza o Nome do Schema
        Sub_Table_Name = Normalize_Table_Name(sender.Name.ToString)

        ' When Fields is Nothing, nothing is filled, including the default id.
        If Not IsNothing(Fields) Then

            'Captura o Nome da Coluna
            Column_Name = Normalize_Column_Name(CType(Fields(0), TextBox).Name.ToString)

            ' Without a Form_Owner, the table name comes only from the sender's own name.
            If Not Form_Owner Is Nothing Then

                'Normaliza o Nome da Tabela
                Form_Name = Normalize_Table_Name(Form_Owner.Name.ToString)

                'Verifica se há um Nome da Possível da Tabela Referenciada (Condicional)
                Sub_Table_Name_Conditional = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name, Column_Name, Schema_Name, Get_Schema_Name(sender))

                ' A referenced table found through the form's column replaces the name taken from
                ' the sender.
                If Sub_Table_Name_Conditional.Trim.Length > 0 Then
                    Sub_Table_Name = Sub_Table_Name_Conditional
                End If

            End If

            ' A default is fetched only when the key box is empty or holds "0", so an id the user
            ' has already entered is never overwritten.
            If sender.Text = "" Or sender.Text = "0" Then

                ' The schema follows the table name. A "cep_" table is read from the CEP database
                ' with that prefix stripped. A sender whose name ends in "_cbo" reads from the CBO
                ' database with the suffix stripped. Anything else reads from the main database.
                ' Each query asks for an active row flagged as default.
                If Sub_Table_Name.Contains("cep_") Then

                    'Carrega a Busca Criteriosa
                    sender.Text = Get_Value_Field_Table("id", Sub_Table_Name.Replace("cep_", ""), "`ativo` = 1 AND `padrao` = 1", 0, Integracao.BD_Cep_Nss, True, False)

                ElseIf Right(sender.Name, 4).ToLower = "_cbo" Then

                    'Carrega a Busca Criteriosa
                    sender.Text = Get_Value_Field_Table("id", Sub_Table_Name.Replace("_cbo", ""), "`ativo` = 1 AND `padrao` = 1", 0, Integracao.BD_Cbo_Nss, True, False)

                Else

                    'Carrega a Busca Criteriosa
                    sender.Text = Get_Value_Field_Table("id", Sub_Table_Name, "`ativo` = 1 AND `padrao` = 1", 0, Integracao.BD_Falcon, True, False)

                End If

            End If

            ' Non-numeric text counts as 0. For example, text "12" loads row 12 in "Geral" mode,
            ' while "abc" or an empty result loads nothing.
            If IIf(IsNumeric(sender.Text), sender.Text, 0) > 0 Then

                Search_Sub_Table_Default(sender.Text, Sub_Table_Name, Fields, "", "Geral", Schema_Name, "", Nothing)

            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Opens the dynamic search dialog for a sub-table picker. Sender_Name, when given, stands in
    ''' for the sender control's name. With Ret_Sender_Name set, the normalized name is passed on as
    ''' the last argument.
    ''' </summary>
    Public Shared Sub Search_Sub_Table_Click(ByRef Form_Owner As Form, ByRef sender As Object, Optional Criterion_Owner As String = "",
                                             Optional Schema_Name As String = "", Optional Sender_Name As String = "", Optional Ret_Sender_Name As Boolean = False)

        ' Sub_Table_Name holds the plain normalized name. Sender_Name_Normalize keeps the
        ' "special" normalization, which may carry extra text after the table name.
        Dim Sub_Table_Name As String = Normalize_Table_Name(IIf(Sender_Name.Trim.Length > 0, Sender_Name, sender.Name.ToString))
        Dim Form_Name As String = String.Empty
        Dim Sub_Table_Special As String = String.Empty
        Dim Sub_Table_Interchange As String = String.Empty
        Dim Sender_Name_Normalize As String = Normalize_Table_Name_Special(IIf(Sender_Name.Trim.Length > 0, Sender_Name, sender.Name.ToString))

        Dim Use_Conditional As Boolean = False

        ' Default filter for active rows. The Life and Warehouse branches below clear it.
        Dim Field_Criterion_Override As String = "`ativo` = 1 "

        If Not Form_Owner Is Nothing Then

            Form_Name = Normalize_Table_Name(Form_Owner.Name.ToString)

            ' Builds a special table name: the plain name plus whatever the special normalization
            ' adds beyond it. If nothing extra is added, it equals the plain name.
            Sub_Table_Special = Sub_Table_Name & Sender_Name_Normalize.Replace(Sub_Table_Name, "")

        End If

        ' The main MySQL schema is the default whenever the caller gives no schema.
        If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name

        'Verifica se a Tabela Especial/Condicional Existe no Banco de Dados
        If Not Valid_Table_Exists(Sub_Table_Special, Schema_Name) Then

            'Verifica se há um Nome Genérico de Tabela Referenciada
            Sub_Table_Special = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name & "_del", "id_" & Sender_Name_Normalize, Schema_Name, Schema_Name)

            'Se não existir, verifica se há um Nome Genérico de Tabela Referenciada (DELETE)
            If Sub_Table_Special.Trim.Length = 0 Then
                'Remove a Condição Deletados p/Tabelas Condicional/Especial
                Sub_Table_Special = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name & "_dlo", "id_" & Sender_Name_Normalize, Schema_Name, Schema_Name)

            End If

            'Se Existir Alguma Tabela, Muda as Variáveis
            If Sub_Table_Special.Trim.Length > 0 Then

                ' Swap: the referenced table becomes the one searched, and the name taken from the
                ' control moves to Sub_Table_Special. Search_Table_Dinamic receives it as its
                ' sixth argument.
                Sub_Table_Interchange = Sub_Table_Name
                Sub_Table_Name = Sub_Table_Special
                Sub_Table_Special = Sub_Table_Interchange

            End If

        End If

        ' The branches are checked in order and the first match wins. The "cep_" and "cbo" tests
        ' look at the resolved table name, while the later tests look at the sender's name, so a
        ' cep table inside a vehicle form still uses the CEP schema.
        If Sub_Table_Name.ToLower.Contains("cep_") Then

            Schema_Name = Integracao.BD_Cep_Nss

        ElseIf Right(Sub_Table_Name.Trim, 3).ToLower.Contains("cbo") Then

            Schema_Name = Integracao.BD_Cbo_Nss

        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Vehicle.ToLower) Then

            Schema_Name = Integracao.BD_Veiculos

        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Meterage) Then

            Schema_Name = Integracao.BD_Medicao

            ' In the measurement schema, any table name containing the configured manufacturer
            ' table name is replaced by that exact name.
            If Sub_Table_Name.ToLower.Contains(Integration_Config_Other_Database.DB_Medicao_Table_Fabricante) Then

                Sub_Table_Name = Integration_Config_Other_Database.DB_Medicao_Table_Fabricante

            End If

            ' Use_Conditional is set only by the measurement, Life and Warehouse branches. It is
            ' passed straight into Search_Table_Dinamic.
            Use_Conditional = True

        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Life.ToLower) Then

            Schema_Name = Integracao.BD_Vida

            ' For Life, the table is always the configured order table, and the special name is
            ' qualified as "schema.table".
            Sub_Table_Name = Integration_Config_Other_Database.DB_Vida_Table_Ordem

            Sub_Table_Special = Schema_Name & "." & Sub_Table_Name

            Use_Conditional = True

            Field_Criterion_Override = String.Empty

        ElseIf sender.name.ToString.ToLower.Contains(CO_Schema_Warehouse) Then

            Schema_Name = Integracao.BD_Almox

            Sub_Table_Name = Integration_Config_Other_Database.DB_Almox_Table_Material

            ' For Warehouse, the searched table is the configured material table. The
            ' schema-qualified name of the sender's own table is kept as the special name.
            Sub_Table_Special = Schema_Name & "." & Normalize_Table_Name(sender.Name.ToString)

            Use_Conditional = True

            Field_Criterion_Override = String.Empty

        End If

        ' The filter joins the default criterion and Criterion_Owner with " AND " only when both
        ' are present. For example, "`ativo` = 1 " plus "x = 2" gives "`ativo` = 1  AND x = 2".
        ' With the default cleared, Criterion_Owner is used alone. "cep_" is stripped only from
        ' the third argument; the sixth argument keeps the full name.
        Clas_Pesquisa.Search_Table_Dinamic(Form_Owner, CO_Method_Search_Default_Sub_Tables, Sub_Table_Name.Replace("cep_", ""), Field_Criterion_Override & IIf(Criterion_Owner.Trim.Length > 0 AndAlso Field_Criterion_Override.Trim.Length > 0, " AND ", "") & Criterion_Owner, "",
                             IIf(Sub_Table_Special.Trim.Length > 0, Sub_Table_Special, Sub_Table_Name), Schema_Name,
                             0, False, False, Use_Conditional, IIf(Ret_Sender_Name = True, Sender_Name_Normalize, ""))

    End Sub

    ''' <summary>
    ''' Does the same work as Search_Sub_Table_Click, but the table context comes from a control
    ''' inside the form. The normalized name is never returned to the caller, and the Sender_Name
    ''' parameter plays no part in the result.
    ''' </summary>
    Public Shared Sub Search_Sub_Table_Self_Sufficing_Click(ByRef Form_Owner As Form, ByRef Control_Owner As Control, ByRef sender As Object, Optional Criterion_Owner As String = "",
                                                            Optional Schema_Name As String = "", Optional Sender_Name As String = "")

        Dim Sub_Table_Name As String = Normalize_Table_Name(sender.Name.ToString)
        Dim Form_Name As String = String.Empty
        Dim Sub_Table_Special As String = String.Empty
        Dim Sub_Table_Interchange As String = String.Empty
        Dim Sender_Name_Normalize As String = Normalize_Table_Name_Special(sender.Name.ToString)

        Dim Use_Conditional As Boolean = False

        Dim Field_Criterion_Override As String = "`ativo` = 1 "

        If Not Form_Owner Is Nothing AndAlso Not Control_Owner Is Nothing Then

            ' Both owners are non-null inside this block, so Form_Name always comes from
            ' Control_Owner's name.
            Form_Name = Normalize_Table_Name(IIf(Not IsNothing(Control_Owner), Control_Owner.Name.ToString, Form_Owner.Name.ToString))

            ' Without both owners, the special name stays empty, and so do the form-based names
            ' built from Form_Name below.
            Sub_Table_Special = Sub_Table_Name & Sender_Name_Normalize.Replace(Sub_Table_Name, "")

        End If

        If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name

        'Verifica se a Tabela Especial/Condicional Existe no Banco de Dados
        If Not Valid_Table_Exists(Sub_Table_Special, Schema_Name) Then

            'Verifica se há um Nome Genérico de Tabela Referenciada
            Sub_Table_Special = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name & "_del", "id_" & Sender_Name_Normalize, Schema_Name, Schema_Name)

            'Se não existir, verifica se há um Nome Genérico de Tabela Referenciada (DELETE)
            If Sub_Table_Special.Trim.Length = 0 Then
                'Remove a Condição Deletados p/Tabelas Condicional/Especial
                Sub_Table_Special = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name & "_dlo", "id_" & Sender_Name_Normalize, Schema_Name, Schema_Name)

            End If

            'Se Existir Alguma Tabela, Muda as Variáveis
            If Sub_Table_Special.Trim.Length > 0 Then

                ' When a referenced table is found, the search runs on it, and the control-derived
                ' name is passed along as the special table.
                Sub_Table_Interchange = Sub_Table_Name
                Sub_Table_Name = Sub_Table_Special
                Sub_Table_Special = Sub_Table_Interchange

            End If

        End If

        ' Uses the same first-match schema selection as Search_Sub_Table_Click. The table-name
        ' tests (cep, cbo) take precedence over the sender-name tests.
        If Sub_Table_Name.ToLower.Contains("cep_") Then

            Schema_Name = Integracao.BD_Cep_Nss

        ElseIf Right(Sub_Table_Name.Trim, 3).ToLower.Contains("cbo") Then

            Schema_Name = Integracao.BD_Cbo_Nss

        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Vehicle.ToLower) Then

            Schema_Name = Integracao.BD_Veiculos

        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Meterage) Then

            Schema_Name = Integracao.BD_Medicao

            If Sub_Table_Name.ToLower.Contains(Integration_Config_Other_Database.DB_Medicao_Table_Fabricante) Then

                Sub_Table_Name = Integration_Config_Other_Database.DB_Medicao_Table_Fabricante

            End If

            Use_Conditional = True

        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Life.ToLower) Then

            Schema_Name = Integracao.BD_Vida

            Sub_Table_Name = Integration_Config_Other_Database.DB_Vida_Table_Ordem

            Sub_Table_Special = Schema_Name & "." & Sub_Table_Name

            Use_Conditional = True

            Field_Criterion_Override = String.Empty

        ElseIf sender.name.ToString.ToLower.Contains(CO_Schema_Warehouse) Then

            Schema_Name = Integracao.BD_Almox

            Sub_Table_Name = Integration_Config_Other_Database.DB_Almox_Table_Material

            Sub_Table_Special = Schema_Name & "." & Normalize_Table_Name(sender.Name.ToString)

            Use_Conditional = True

            Field_Criterion_Override = String.Empty

        End If

        ' The final argument is empty, so the dialog gets no sender name back.
        Clas_Pesquisa.Search_Table_Dinamic(Form_Owner, CO_Method_Search_Default_Sub_Tables, Sub_Table_Name.Replace("cep_", ""), Field_Criterion_Override & IIf(Criterion_Owner.Trim.Length > 0 AndAlso Field_Criterion_Override.Trim.Length > 0, " AND ", "") & Criterion_Owner, "",
                             IIf(Sub_Table_Special.Trim.Length > 0, Sub_Table_Special, Sub_Table_Name), Schema_Name,
                             0, False, False, Use_Conditional, "")

    End Sub

    ''' <summary>
    ''' Reloads the fields for the id typed into Fields(0) once the control loses focus. Form_Owner
    ''' must not be Nothing, because its name is read immediately.
    ''' </summary>
    Public Shared Sub Search_Sub_Table_LostFocus(ByRef Form_Owner As Form, ByRef sender As Object, ByRef Fields() As Control, Optional Criterion_Owner As String = "", Optional Schema_Name As String = "")

        'Set Variáveis de Campo
        Dim Id_Sub_Table As Double = IIf(IsNumeric(CType(Fields(0), TextBox).Text), CType(Fields(0), TextBox).Text, 0)

        ' The column name comes from the id TextBox. It is combined with the form name to ask
        ' which table that column references.
        Dim Column_Name As String = Normalize_Column_Name(CType(Fields(0), TextBox).Name.ToString)
        Dim Sub_Table_Schema_Name As String = Get_Schema_Name(sender)
        Dim Sub_Table_Name As String = Normalize_Table_Name(sender.Name.ToString)
        Dim Form_Name As String = Normalize_Table_Name(Form_Owner.Name.ToString)
        ' The caller's Schema_Name is used only for these lookups. The sender's own schema
        ' replaces it afterwards.
        Dim Sub_Table_Name_Condicional As String = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name, Column_Name, Schema_Name, Sub_Table_Schema_Name)

        'Verifica se há um Nome da Possível da Tabela Referenciada (Condicional)
        If Sub_Table_Name_Condicional.Trim.Length = 0 Then

            'Verifica se há um Nome Genérico de Tabela Referenciada
            Sub_Table_Name_Condicional = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name & "_del", Column_Name, Schema_Name, Sub_Table_Schema_Name)

            'Se não existir, verifica se há um Nome Genérico de Tabela Referenciada (DELETE)
            If Sub_Table_Name_Condicional.Trim.Length = 0 Then
                'Remove a Condição Deletados p/Tabelas Condicional/Especial
                Sub_Table_Name_Condicional = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name & "_dlo", Column_Name, Schema_Name, Sub_Table_Schema_Name)

            End If

        End If

        ' From here on, the schema is the one derived from the sender's name, whatever the caller
        ' passed.
        Schema_Name = Sub_Table_Schema_Name

        If sender.Name.ToString.ToLower.Contains(CO_Schema_Life.ToLower) Then

            Schema_Name = Integracao.BD_Vida

            Sub_Table_Name = Integration_Config_Other_Database.DB_Vida_Table_Ordem

            ' Life lookups always use the configured order table with no conditional table.
            Sub_Table_Name_Condicional = String.Empty

        End If

        'Carrega a Busca do Item Clicado
        Search_Sub_Table_Default(Id_Sub_Table, Sub_Table_Name, Fields, Criterion_Owner, CO_Navigate_Broad, Schema_Name, Sub_Table_Name_Condicional, Nothing)

    End Sub

    ''' <summary>
    ''' Moves through sub-table records when a navigation button is pressed. The direction comes
    ''' from the button's name, and the current id is read from Fields(0).
    ''' </summary>
    Public Shared Sub Navigate_Sub_Tables(ByRef sender As Object, ByRef Fields() As Control,
                                          Optional Criterion_Owner As String = "", Optional Schema_Name As String = "", Optional ByRef Form_Owner As Form = Nothing)

        'Captura o ID de Busca
        Dim Id_Sub_Table As Double = IIf(IsNumeric(CType(Fields(0), TextBox).Text), CType(Fields(0), TextBox).Text, 0)

        Dim Sub_Table_Schema_Name As String = Get_Schema_Name(sender)

        Dim Sub_Table_Name As String = Normalize_Table_Name(sender.Name.ToString)

        ' Despite its name, this variable holds the navigation mode (first, previous, next, last
        ' or broad). It goes to Search_Sub_Table_Default as the mode argument.
        Dim Sub_Table_Special As String = Get_Navigate_Type(sender)

        Dim Column_Name As String = String.Empty
        Dim Form_Name As String = String.Empty
        Dim Sub_Table_Name_Condicional As String = String.Empty

        'Verifica o Form Pai da Nevegação
        If Not Form_Owner Is Nothing Then

            'Set Variáveis de Campo
            Column_Name = Normalize_Column_Name(CType(Fields(0), TextBox).Name.ToString)
            Form_Name = Normalize_Table_Name(Form_Owner.Name.ToString)

            'Verifica se há um Nome da Possível da Tabela Referenciada (Condicional)
            Sub_Table_Name_Condicional = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name, Column_Name, Schema_Name, Sub_Table_Schema_Name)

            ' Only a table found directly under the form name replaces Sub_Table_Name. Matches
            ' from the "_del" and "_dlo" variants are passed only as the conditional table.
            If Sub_Table_Name_Condicional.Trim.Length > 0 Then Sub_Table_Name = Sub_Table_Name_Condicional

            If Sub_Table_Name_Condicional.Trim.Length = 0 Then

                'Verifica se há um Nome Genérico de Tabela Referenciada
                Sub_Table_Name_Condicional = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name & "_del", Column_Name, Schema_Name, Sub_Table_Schema_Name)

            End If

            If Sub_Table_Name_Condicional.Trim.Length = 0 Then

                'Remove a Condição Deletados p/Tabelas Condicional/Especial
                Sub_Table_Name_Condicional = Mod_Structure_Table.Get_Referenced_Table_Name_In_Column_Name(Form_Name & "_dlo", Column_Name, Schema_Name, Sub_Table_Schema_Name)

            End If

        End If

        'Seta o Schema_Name
        Schema_Name = Sub_Table_Schema_Name

        'Carrega a Busca Criteriosa
        Search_Sub_Table_Default(Id_Sub_Table, Sub_Table_Name, Fields, Criterion_Owner, Sub_Table_Special, Schema_Name, Sub_Table_Name_Condicional, Nothing)

    End Sub

    ''' <summary>
    ''' Returns the text before the first "_", or the whole name if there is none. InStr is 1-based,
    ''' so for "ab_cd" it returns 3, and Substring(0, 2) gives "ab". A name starting with "_" gives
    ''' an empty prefix.
    ''' </summary>
    Public Shared Function Get_Schema_Name_Prefix(Schema_Name As String) As String

        Dim Schema_Name_Prefix As String = String.Empty

        'Trata apenas se possuir o ´_´
        If Schema_Name.Contains("_") Then

            'Pega o Prefixo Tomando o Primeiro Separador

            Schema_Name_Prefix = Schema_Name.Substring(0, InStr(Schema_Name, "_") - 1)

        Else
            'Sem Separador, Prefixo é Igual ao Schema
            Schema_Name_Prefix = Schema_Name
        End If

        Return Schema_Name_Prefix

    End Function

    ''' <summary>
    ''' Maps a control's name to a database schema by substring tests, checked in order, where the
    ''' first match wins. Names that match nothing fall back to the main MySQL schema.
    ''' </summary>
    Public Shared Function Get_Schema_Name(sender As Object) As String

        Dim Schema_Name As String = String.Empty

        'Verifica se a Tabela Possui Schema
        If sender.Name.ToString.ToLower.Contains("_cep_") Then
            Schema_Name = Integracao.BD_Cep_Nss
        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Warehouse) Then
            Schema_Name = Integracao.BD_Almox
        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Vehicle.ToLower) Then
            Schema_Name = Integracao.BD_Veiculos
        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Patrimony) Then
            Schema_Name = Integracao.BD_Imob
        ElseIf sender.Name.ToString.ToLower.Contains(CO_Schema_Life.ToLower) Then
            Schema_Name = Integracao.BD_Vida
        ElseIf Right(sender.Name, 4) = "_cbo" Or sender.Name.ToString.ToLower.Contains("_cbo_") Then
            Schema_Name = Integracao.BD_Cbo_Nss
        Else
            If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name
        End If

        Return Schema_Name

    End Function

    ''' <summary>
    ''' Derives the navigation mode from a button's lowercased name. The tests run first, previous,
    ''' next, last, and the first contained constant wins. Names matching none of them give the
    ''' broad mode.
    ''' </summary>
    Public Shared Function Get_Navigate_Type(sender As Object) As String

        Dim Navigate_Type = String.Empty

        If sender.Name.ToString.ToLower.Contains(CO_Btn_First) Then
            Navigate_Type = CO_Navigate_First
        ElseIf sender.Name.ToString.ToLower.Contains(CO_Btn_Previous) Then
            Navigate_Type = CO_Navigate_Previous
        ElseIf sender.Name.ToString.ToLower.Contains(CO_Btn_Next) Then
            Navigate_Type = CO_Navigate_Next
        ElseIf sender.Name.ToString.ToLower.Contains(CO_Btn_Last) Then
            Navigate_Type = CO_Navigate_Last
        Else
            Navigate_Type = CO_Navigate_Broad
        End If
        Return Navigate_Type

    End Function

#End Region

#End Region

#End Region

#Region "[Fields Values Controls]"

    ''' <summary>
    ''' Finds every control with this name at any nesting depth and writes the string into each one
    ''' that is a TextBox. When there is no match, nothing is written.
    ''' </summary>
    Public Shared Sub Set_Value_Field_Value_String(ByRef Control_Owner As Control, Field As String, Value As String)

        Dim Controls_Group = Control_Owner.Controls
        Dim Controls_Group_Search() As Control = Nothing
        Controls_Group_Search = Controls_Group.Find(Field, True)
        If Controls_Group_Search.Length > 0 Then
            For Each Control_Operation In Controls_Group_Search
                If TypeOf Control_Operation Is TextBox Then
                    CType(Control_Operation, TextBox).Text = Value

                End If
            Next
        End If

    End Sub

    Public Shared Sub Set_Value_Field_Value_Decimal(ByRef Control_Owner As Control, Field As String, Value As Double)

        Dim Controls_Group = Control_Owner.Controls
        Dim Controls_Group_Search() As Control = Nothing
        Controls_Group_Search = Controls_Group.Find(Field, True)
        If Controls_Group_Search.Length > 0 Then
            For Each Control_Operation In Controls_Group_Search
                If TypeOf Control_Operation Is TextBox Then
                    ' The Double is implicitly converted to text with the current culture's
                    ' formatting. Format_Number_Tag then reformats the box.
                    CType(Control_Operation, TextBox).Text = Value
                    Format_Number_Tag(CType(Control_Operation, TextBox))
                End If
            Next
        End If

    End Sub

    Public Shared Sub Set_Value_Field_Value_Integer(ByRef Control_Owner As Control, Field As String, Value As Integer)

        Dim Controls_Group = Control_Owner.Controls
        Dim Controls_Group_Search() As Control = Nothing
        Controls_Group_Search = Controls_Group.Find(Field, True)
        If Controls_Group_Search.Length > 0 Then
            For Each Control_Operation In Controls_Group_Search
                If TypeOf Control_Operation Is TextBox Then
                    ' Writes the Integer's text form directly, with no number formatting, unlike
                    ' the decimal variant.
                    CType(Control_Operation, TextBox).Text = Value

                End If
            Next
        End If

    End Sub

#End Region

End Class
