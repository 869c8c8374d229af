Imports ADODB
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_FileSystem

Imports GemBox.Spreadsheet
Partial Public Module Mod_Query

#Region "Query Data"
    ''' <summary>
    ''' Builds the comma-separated "`column` = value" list for the dependency controls. Each TextBox
    ''' gives one id_ assignment. It can also give in_, sg_, vl_ and ds_ assignments, one for each
    ''' of the columns instalacao, sigla, valor and descricao found in the table the control points
    ''' to. Controls of any other type add nothing. A Nothing or empty array returns an empty
    ''' string.
    ''' </summary>
    Private Function Mount_Minor(ByRef Ctrl_Sub_Fields() As Control, _
                                 Optional ByVal Schema_Name As String = "") As String
        Dim Campo As String = String.Empty
        Dim Sql_Parameter As String = String.Empty
        Dim Schema_Fk As String = String.Empty
        Dim Table_Fk As String = String.Empty
        Dim Int_id_fk As Double = 0
        Dim Str_Fk_sigla As String = String.Empty
        Dim Str_Fk_valor As String = String.Empty
        Dim Str_Fk_descricao As String = String.Empty
        Dim Str_Fk_in_name As String = String.Empty
        Dim Bool_Column_id As Boolean = False
        Dim Bool_Column_sigla As Boolean = False
        Dim Bool_Column_valor As Boolean = False
        Dim Bool_Column_descricao As Boolean = False

        If (Not Ctrl_Sub_Fields Is Nothing) Then

            ' The control name picks the target. A name with cep_ uses the schema
            ' Integracao.BD_Cep_Nss and drops cep_ from the column. A name with the
            ' Clas_Objetos.CO_Schema_Meterage marker uses Integracao.BD_Medicao and strips that
            ' suffix from the table. Any other name uses the caller's schema and the table given
            ' by Normalize_Table_Name_In_Column_Name.
            For Each Ctrl In Ctrl_Sub_Fields
                Campo = Normalize_Column_Name(Ctrl.Name.ToString)

                If Campo.ToLower.Contains("cep_") Then
                    Schema_Fk = Integracao.BD_Cep_Nss
                    Campo = Campo.ToLower.Replace("cep_", "")
                    Table_Fk = Normalize_Table_Name(Ctrl.Name.ToString())
                ElseIf Campo.ToLower.Contains(Clas_Objetos.CO_Schema_Meterage.ToLower) Then
                    Schema_Fk = Integracao.BD_Medicao
                    Table_Fk = Normalize_Table_Name(Ctrl.Name.ToString()).Replace("_" & Clas_Objetos.CO_Schema_Meterage.ToLower, "")
                Else
                    Schema_Fk = Schema_Name
                    Table_Fk = Normalize_Table_Name_In_Column_Name(Normalize_Table_Name(Ctrl.Name.ToString()))
                End If

                If TypeOf Ctrl Is TextBox Then

                    ' The columns are checked again for each control, so the set of assignments
                    ' follows the shape of that control's table. Bool_Column_id tracks the
                    ' instalacao column, not an id column, and decides whether the in_ assignment
                    ' is written.
                    Bool_Column_id = Valid_Column_Exists(Table_Fk, "instalacao", Schema_Fk)
                    Bool_Column_sigla = Valid_Column_Exists(Table_Fk, "sigla", Schema_Fk)
                    Bool_Column_valor = Valid_Column_Exists(Table_Fk, "valor", Schema_Fk)
                    Bool_Column_descricao = Valid_Column_Exists(Table_Fk, "descricao", Schema_Fk)

                    ' Text that is empty or not numeric becomes 0. For example, "15" gives 15.0
                    ' and "abc" gives 0.
                    Int_id_fk = Convert.ToDouble(IIf(IsNumeric(CType(Ctrl, TextBox).Text), _
                                                     CType(Ctrl, TextBox).Text, 0))

                    ' Lookups run only for a positive id. Each lookup reads a single column from
                    ' Table_Fk, filtered by `id` equal to the value typed in the control.
                    If Int_id_fk > 0 Then
                        If Bool_Column_id = True Then Str_Fk_in_name = Get_Value_Field_Table("instalacao", _
                                                                                          Table_Fk, _
                                                                                          "`id` = " & Int_id_fk, _
                                                                                          "", _
                                                                                          Schema_Fk, _
                                                                                          False, _
                                                                                          False)
                        If Bool_Column_sigla = True Then Str_Fk_sigla = Get_Value_Field_Table("`sigla`", _
                                                                                              Table_Fk, _
                                                                                              "`id`= " & Int_id_fk, _
                                                                                              "", _
                                                                                              Schema_Fk, _
                                                                                              False, _
                                                                                              False)
                        If Bool_Column_valor = True Then Str_Fk_valor = Get_Value_Field_Table("`valor`", _
                                                                                              Table_Fk, _
                                                                                              "`id`= " & Int_id_fk, _
                                                                                              "", _
                                                                                              Schema_Fk, _
                                                                                              False, _
                                                                                              False)
                        If Bool_Column_descricao = True Then Str_Fk_descricao = Get_Value_Field_Table("`descricao`", _
                                                                                              Table_Fk, _
                                                                                              "`id`= " & Int_id_fk, _
                                                                                              "", _
                                                                                              Schema_Fk, _
                                                                                              False, _
                                                                                              False)
                    End If

                        ' The column name is rebuilt from Campo with every "id_" removed and the
                        ' prefix added back. For example, Campo "id_cidade" with text "15" gives
                        ' "`id_cidade` = 15". With text "0" it gives "`id_cidade` = NULL". ", " is
                        ' added only when something is already in the list.
                        Sql_Parameter &= IIf(Sql_Parameter.Trim <> "", ", ", "") & _
                                       "`id_" & Campo.ToLower.Replace("id_", "") & "` = " & _
                                       IIf(Int_id_fk > 0, Int_id_fk, "NULL")

                        ' The in_, sg_ and ds_ values go through Set_String_MySql_Id together with
                        ' the id. When the id is 0, no lookup has run, so the values passed are
                        ' whatever the string variables already hold.
                        If Bool_Column_id = True Then
                            Sql_Parameter &= IIf(Sql_Parameter.Trim <> "", ", ", "") & _
                                   "`in_" & Campo.ToLower.Replace("id_", "") & "` = " & _
                                   Set_String_MySql_Id(Int_id_fk,
                                                       Str_Fk_in_name,
                                                       False)
                        End If

                        If Bool_Column_sigla Then Sql_Parameter &= IIf(Sql_Parameter.Trim <> "", ", ", "") & _
                                   "`sg_" & Campo.ToLower.Replace("id_", "") & "` = " & _
                                   Set_String_MySql_Id(Int_id_fk,
                                                       str_Fk_sigla,
                                                       False)
                        ' valor is formatted as a number through Set_Double_MySql, unlike the
                        ' other looked-up columns.
                        If Bool_Column_valor Then Sql_Parameter &= IIf(Sql_Parameter.Trim <> "", ", ", "") & _
                                   "`vl_" & Campo.ToLower.Replace("id_", "") & "` = " & _
                                   Set_Double_MySql(Str_Fk_valor)
                        If Bool_Column_descricao = True Then Sql_Parameter &= IIf(Sql_Parameter.Trim <> "", ", ", "") & _
                          "`ds_" & Campo.ToLower.Replace("id_", "") & "` = " & _
                          Set_String_MySql_Id(Int_id_fk,
                                              Str_Fk_descricao,
                                              False)


                End If

            Next
        End If
        ' The result has no leading or trailing separator, so the caller must supply the comma
        ' that joins it to its own list.
        Return Sql_Parameter
    End Function

    ''' <summary>
    ''' Saves the form as a new row. It checks the required controls first. If they pass, it builds
    ''' one INSERT ... SET statement from the main-table controls (Mount_Major) and the dependency
    ''' controls (Mount_Minor) and runs it in a transaction on the shared Adodb_Connection. It
    ''' returns 1 on success. It returns -1 after a failed validation or any error, so callers
    ''' cannot tell those two cases apart.
    ''' </summary>
    Public Function Save_Det(ByRef Ctrl_Fields As Control,
                             ByVal Table_name As String,
                             ByVal Id_Manager As Double,
                             Optional ByVal Schema_Name As String = "",
                             Optional ByVal Regex As Boolean = True) As Integer

        Dim Ctrl_Fields_Control() As Control = Nothing
        Dim Ctrl_Fields_Filter() As Control = Nothing
        Dim Ctrl_Fields_Filter_SubFields() As Control = Nothing
        Dim Values_Fields As String = String.Empty
        Dim Sql_Manager As String = String.Empty
        Dim Sql_Parameters_Row As String = String.Empty
        Dim Int_Return As Integer = -1
        Dim In_name As ComboBox = Nothing

        Try

            ' The fallback schema is used for the INSERT target and is also passed to the
            ' validation and to the column checks in Mount_Minor.
            If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name

            'Lista de campos obrigatórios tabela principal
            Ctrl_Fields_Filter = Clas_Objetos.Get_Fields_Control(Ctrl_Fields,
                                                                 Table_name.Replace("`", ""),
                                                                 SS_Required,
                                                                 "",
                                                                 False)

            'Lista de campos Subform
            Ctrl_Fields_Filter_SubFields = Clas_Objetos.Get_Fields_Control(Ctrl_Fields,
                                                                           Table_name.Replace("`", ""),
                                                                           SS_Dependency,
                                                                           "",
                                                                           False)

            'Verifica se existem campos obrigatórios
            Values_Fields = Clas_Objetos.Fields_Required(Ctrl_Fields_Filter, Table_name, Schema_Name, Regex)

            ' Fields_Required returns a non-empty message when a required control is missing. In
            ' that case nothing is written.
            If Values_Fields.Length > 0 Then
                MessageBox.Show(Values_Fields, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Int_Return = -1
            Else

                'Busca campos correspondentes
                Ctrl_Fields_Control = Clas_Objetos.Get_Fields_Control(Ctrl_Fields,
                                                                      Table_name.Replace("`", ""),
                                                                      SS_Control,
                                                                      "",
                                                                      False)

                ' dt_cadastro always takes the server time. The header ends with a comma, so the
                ' text appended after it must begin directly with an assignment.
                Sql_Manager = "INSERT INTO `" & Schema_Name.Replace("`", "") & "`.`" & Table_name.Replace("`", "") & "` SET `dt_cadastro` = CURRENT_TIMESTAMP()," 'Cabecalho da Query    

                Sql_Parameters_Row = Mount_Major(Table_name,
                                                 Ctrl_Fields_Control,
                                                 In_name,
                                                 Schema_Name
                                                  )

                'Forma demais campos    
                If Not Ctrl_Fields_Filter_SubFields Is Nothing Then

                    ' The separator is added only when Mount_Major produced text, so the
                    ' dependency assignments join the list with exactly one comma.
                    Sql_Parameters_Row &= IIf(Sql_Parameters_Row.Trim.Length > 0, ", ", "")
                    Sql_Parameters_Row &= Mount_Minor(Ctrl_Sub_Fields:=Ctrl_Fields_Filter_SubFields,
                                                      Schema_Name:=Schema_Name
                    )
                End If

                ' The output of Set_User_Table_Name is appended with no separator added here.
                Sql_Parameters_Row &= Set_User_Table_Name("", "")

                'inicia transação
                Adodb_Connection.Execute("START TRANSACTION")
                ' START TRANSACTION, INSERT and COMMIT are separate Execute calls. If the INSERT
                ' raises, COMMIT is skipped and the Catch issues the ROLLBACK.
                Adodb_Connection.Execute(Sql_Manager & Sql_Parameters_Row)
                Adodb_Connection.Execute("COMMIT")
                MessageBox.Show("Registro salvo com sucesso.",
                                Default_MessageBox_System,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)

                Int_Return = 1
            End If

            Return Int_Return
        Catch ex As Exception

            ' The last entry of the ADO Errors collection decides the message. MySQL native error
            ' 1062 is a duplicate-key violation and gets its own message. Other provider errors
            ' show their description. When the collection is empty, for example for a .NET
            ' exception raised before any SQL ran, ex.Message is shown instead.
            With Adodb_Connection
                'Verifica se existe algum erro do mysql
                If .Errors.Count > 0 Then

                    If Adodb_Connection.Errors(.Errors.Count - 1).NativeError = 1062 Then

                        MessageBox.Show("Erro: Registro já existe!",
                                    Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Else

                        MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString,
                                    Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    End If

                    ' After a provider error the insert is rolled back, and then AUTO_INCREMENT is
                    ' set to 1. MySQL raises a value below the current maximum to one past the
                    ' highest existing id, so the counter resumes right after the last stored row.
                    Adodb_Connection.Execute("ROLLBACK")

                    'Esta query irá resetar o auto_increment da tabela, isto só ocorrerá quando a sentença anterior dar erro
                    Sql_Manager = "ALTER TABLE `" & Schema_Name.Replace("`", "") & "`.`" & Table_name.Replace("`", "") & "` AUTO_INCREMENT = 1 "
                    Adodb_Connection.Execute(Sql_Manager)
                Else
                    MessageBox.Show("Erro: " & ex.Message,
                                    Default_MessageBox_System,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With

            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Sets `ativo` = 1 on the row with the given id in each listed table, all inside one
    ''' transaction. The optional criterion is ANDed into every UPDATE. It returns True after COMMIT
    ''' and False after any error, which is rolled back.
    ''' </summary>
    Public Function Save_Reactivate(ByVal Table_Name() As String,
                                    ByVal Id As Double,
                                    Optional ByVal Schema_Name As String = "",
                                    Optional ByVal Criterion_Save As String = "") As Boolean

        Dim Return_Function As Boolean
        Dim Sql_Manager As String = String.Empty

        Try

            If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name

            'inicia transação
            Adodb_Connection.Execute("START TRANSACTION")

            For Each tb In Table_Name
                Sql_Manager = "UPDATE `" & Schema_Name.Replace("`", "") & "`.`" & tb.Replace("`", "") & "` SET `ativo` = 1 WHERE `id` = " & Id

                If Criterion_Save.Trim.Length > 0 Then
                    ' A criterion that starts with WHERE has every "WHERE" in it replaced by AND.
                    ' Because Criterion_Save is reassigned, later tables in the loop see the text
                    ' already changed. For example, "WHERE `tipo` = 2" is appended after a single
                    ' space as "AND `tipo` = 2", and "`tipo` = 2" gets " AND " in front.
                    If Microsoft.VisualBasic.Left(Criterion_Save.Trim, 5) = "WHERE" Then Criterion_Save = Criterion_Save.Replace("WHERE", "AND")

                    Sql_Manager &= IIf(Microsoft.VisualBasic.Left(Criterion_Save.Trim, 3) <> "AND", " AND ", " ") & Criterion_Save.Trim
                End If

                ' Every UPDATE runs in the same open transaction. An empty table array commits an
                ' empty transaction and still shows the success message.
                Adodb_Connection.Execute(Sql_Manager)

            Next

            Adodb_Connection.Execute("COMMIT")

            MessageBox.Show("Registro reativado com sucesso!",
                            Default_MessageBox_System,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)

            Return_Function = True
            Return Return_Function
        Catch ex As Exception
            With Adodb_Connection
                'Verifica se existe algum erro do mysql
                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString,
                                Default_MessageBox_System,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)


                    ' Both error branches only roll back. Unlike Save_Det, no AUTO_INCREMENT
                    ' statement is run here.
                    Adodb_Connection.Execute("ROLLBACK")

                Else

                    MessageBox.Show("Erro: " & ex.Message,
                                Default_MessageBox_System,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With

            Return_Function = False
            Return Return_Function
        End Try
    End Function

    ''' <summary>
    ''' Deletes a row after confirmation when it exists and Valid_Registry_In_Use reports it as not
    ''' in use. If the row is in use and still active, it offers to set `ativo` = 0 instead. It
    ''' returns True only when a DELETE or UPDATE was committed. It returns False for an id of 0 or
    ''' less, a row not found, a declined dialog, a row already inactive, or an error.
    ''' </summary>
    Public Function Exclude(ByRef Form_Owner As Form,
                            ByVal Table_Name As String,
                            ByVal Id As Double,
                            Optional ByVal Schema_Name As String = "",
                            Optional ByVal Criterion_Exclude As String = "",
                            Optional ByVal Clear_Form As Boolean = True) As Boolean
        Dim Bool_Excluido As Boolean = False
        Dim sql_Excluir As String = String.Empty

        Try

            If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name

            ' An id of 0 or less skips everything, shows no message, and returns False.
            If Id > 0 Then

                If Criterion_Exclude.Trim.Length > 0 Then
                    ' The criterion gets the same WHERE-to-AND rewrite as in Save_Reactivate.
                    If Microsoft.VisualBasic.Left(Criterion_Exclude.Trim, 5) = "WHERE" Then Criterion_Exclude = Criterion_Exclude.Replace("WHERE", "AND")
                End If

                ' The existence check uses the same id-plus-criterion filter as the DELETE. If the
                ' criterion excludes the row, the method returns False without a message.
                If Valid_Registry_Table("`id`",
                                         Table_Name,
                                "`id` = " & Id & IIf(Criterion_Exclude.Trim.Length > 0, _
                                                     IIf(Microsoft.VisualBasic.Left(Criterion_Exclude.Trim, 3) <> "AND", _
                                                         " AND ", " ") & Criterion_Exclude, _
                                                     ""), _
                                         Schema_Name) Then

                    ' Both confirmation dialogs default to No (Button2), so pressing Enter
                    ' cancels.
                    If Not Valid_Registry_In_Use(Table_Name, Id, Nothing, Schema_Name, True) Then
                        If MessageBox.Show("Deseja excluir o registro selecionado?",
                                           Default_MessageBox_System,
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Question,
                                           MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                            'inicia transação
                            Adodb_Connection.Execute("START TRANSACTION")

                            sql_Excluir = "DELETE FROM `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "` WHERE `id` = " & Id

                            If Criterion_Exclude.Trim.Length > 0 Then sql_Excluir &= IIf(Microsoft.VisualBasic.Left(Criterion_Exclude.Trim, 3) <> "AND", _
                                                                                         " AND ", " ") & Criterion_Exclude.Trim

                            Adodb_Connection.Execute(sql_Excluir)
                            ' The DELETE is committed before the AUTO_INCREMENT statement, so that
                            ' statement runs outside the transaction.
                            Adodb_Connection.Execute("COMMIT")

                            ' MySQL moves the counter to one past the highest remaining id. For
                            ' example, with ids 1 to 10, deleting id 10 makes the next insert get
                            ' 10 again, while deleting id 5 leaves the next id at 11.
                            sql_Excluir = "ALTER TABLE `" & Schema_Name.Replace("`", "") & "`.`" & Table_Name.Replace("`", "") & "` AUTO_INCREMENT = 1 "
                            Adodb_Connection.Execute(sql_Excluir)

                            MessageBox.Show("Registro excluído com sucesso!",
                                            Default_MessageBox_System,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)

                            ' The form is cleared only after a hard delete, never after a
                            ' deactivation.
                            If Clear_Form Then Form_Clear(Form_Owner)

                            Bool_Excluido = True
                        End If

                    Else
                        'Se o registro está selecionado e ativo 
                        If Valid_Registry_Table("`id`",
                                             Table_Name,
                                   "`id` = " & Id & " AND `ativo` = 1",
                                             Schema_Name) Then

                            If MessageBox.Show("Não será possível excluir este registro, já possui movimentação!" & vbNewLine & _
                                               "Deseja desativar este registro?",
                                               Default_MessageBox_System,
                                               MessageBoxButtons.YesNo,
                                               MessageBoxIcon.Question,
                                               MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                                'inicia transação, se já estiver com o registro desativado, pois usuário pode reativar
                                Adodb_Connection.Execute("START TRANSACTION")

                                ' The row stays in the table with `ativo` = 0 and can be brought
                                ' back with Save_Reactivate. The same criterion restricts the
                                ' update.
                                sql_Excluir = "UPDATE " & Schema_Name.Replace("`", "") & "." & Table_Name.Replace("`", "") & " SET `ativo` = 0 WHERE `id` = " & Id

                                If Criterion_Exclude.Trim.Length > 0 Then sql_Excluir &= IIf(Microsoft.VisualBasic.Left(Criterion_Exclude.Trim, 3) <> "AND", _
                                                                                             " AND ", " ") & Criterion_Exclude.Trim

                                Adodb_Connection.Execute(sql_Excluir)
                                Adodb_Connection.Execute("COMMIT")

                                MessageBox.Show("Registro desativado com sucesso!",
                                                Default_MessageBox_System,
                                                MessageBoxButtons.OK,
                                                 MessageBoxIcon.Information)
                                Bool_Excluido = True
                            End If

                        Else

                            ' An in-use row that is already inactive only gets an informational
                            ' message, and the method returns False.
                            MessageBox.Show("Este Registro já foi desativado!",
                                            Default_MessageBox_System,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)

                        End If
                    End If

                End If

            End If

            Return Bool_Excluido
        Catch ex As Exception
            ' A failure after COMMIT, such as in the AUTO_INCREMENT statement, leaves the delete
            ' in place. The ROLLBACK then has nothing to undo, and the method returns False.
            With Adodb_Connection
                'Verifica se existe algum erro do mysql
                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString,
                                Default_MessageBox_System,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)

                    Adodb_Connection.Execute("ROLLBACK")

                Else

                    MessageBox.Show("Erro: " & ex.Message,
                                Default_MessageBox_System,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With

            Return False
        End Try
    End Function

#End Region


End Module
