' Handles the os_projeto records: it inserts a project, deletes one together with its motivo rows,
' loads a record into form controls with record navigation, and copies a project's motivo rows
' into a tmp_ table. Form controls are matched to table columns by the name returned from
' Normaliza_Campo_Normal. Insert, delete and the motivo copy each wrap their SQL in START
' TRANSACTION and COMMIT on the shared Adodb_Connection. On an exception they send ROLLBACK and
' show a message box, so callers only see a False return or nothing.
Imports System.Drawing
Imports System.Windows.Forms

Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Mod_Hand

Partial Module Mod_Ordem_Servico

#Region "Rotinas Tabela: tb_x_os_projeto"
#Region "Funções Insert, Delete, Update, Load, Navegação"
    ''' <summary>
    ''' pCampos must hold the id, id_os and id_os_sub controls at indexes 0, 1 and 2, as TextBoxes,
    ''' because they are cast directly later on. Returns False after a warning if validation fails.
    ''' On success the new key is written back into pCampos(0).
    ''' </summary>
    Public Function Insert_Os_Projeto(ByRef pCampos() As Control) As Boolean
        Const c0id As Integer = 0, c1id_os As Integer = 1, c2id_os_sub As Integer = 2

        ' Holds the key returned by Get_Last_Insert_ID, which is later written to the id TextBox
        ' and passed to the temporary-table refresh.
        Dim lngLast_Insert_ID As Double = 0
        ' Stays at the default Date value if no DateTimePicker named dt_projeto is in pCampos, and
        ' that value is still passed to Update_OS_Dt_Projeto.
        Dim dtmProjeto As Date = Nothing
        Dim istrCampo As String = ""

        'Validar Campos
        Dim istrCampos_Load() As Control = {pCampos(c0id), pCampos(c1id_os), pCampos(c2id_os_sub)}
        ' Only these three controls are validated; observacao and the date are not checked. A
        ' non-empty message aborts before any transaction starts.
        Dim strMsg As String = TestarCampos(istrCampos_Load)
        Dim pstrComando As String = ""
        If strMsg.Length > 0 Then
            MessageBox.Show(strMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Try
            'Inicia transação
            Adodb_Connection.Execute("START TRANSACTION")

            'Inserir
            pstrComando = "INSERT INTO " & Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Projeto & " SET "
            ' The first assignment has no leading comma, so every column the loop adds can start
            ' with ", ".
            pstrComando &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"

            ' Any control whose type and normalized name are not one of the four handled pairs
            ' adds nothing to the statement.
            For Each _Campo In pCampos
                istrCampo = Normaliza_Campo_Normal(_Campo.Name.ToString)
                If TypeOf _Campo Is DateTimePicker Then
                    If istrCampo.ToLower = "dt_projeto" Then
                        dtmProjeto = CType(_Campo, DateTimePicker).Value
                        pstrComando &= ", `" & istrCampo & "` = '" & Set_Date_MySql(dtmProjeto, True) & "'"
                    End If
                ElseIf TypeOf _Campo Is TextBox Then
                    If istrCampo.ToLower = "id_os" Then
                        ' Numeric text greater than zero is inserted unquoted; anything else
                        ' becomes NULL. For example, "12" gives `id_os` = 12, while "0" or "abc"
                        ' gives `id_os` = NULL.
                        pstrComando &= ", `" & istrCampo & "` = " & IIf(IIf(IsNumeric(CType(_Campo, TextBox).Text), CType(_Campo, TextBox).Text, 0) > 0, CType(_Campo, TextBox).Text, "NULL")
                    ElseIf istrCampo.ToLower = "id_os_sub" Then
                        pstrComando &= ", `" & istrCampo & "` = " & IIf(IIf(IsNumeric(CType(_Campo, TextBox).Text), CType(_Campo, TextBox).Text, 0) > 0, CType(_Campo, TextBox).Text, "NULL")
                    ElseIf istrCampo.ToLower = "observacao" Then
                        ' The text goes through Set_String_MySql before being placed inside single
                        ' quotes.
                        pstrComando &= ", `" & istrCampo & "` = '" & Set_String_MySql(CType(_Campo, TextBox).Text, False) & "'"
                    End If
                End If
            Next
            ' The string from Set_User_Table_Name is appended as-is after the last column
            ' assignment.
            pstrComando &= Set_User_Table_Name("", "")
            Adodb_Connection.Execute(pstrComando)

            'Apurar o Último Id Inserido
            lngLast_Insert_ID = Get_Last_Insert_ID(Clas_Pad_Pesq.istrTabela_Os_Projeto, Integracao.BD_Falcon)
            ' Runs after the INSERT on the same connection, so the form shows the key of the row
            ' just created.
            CType(pCampos(c0id), TextBox).Text = lngLast_Insert_ID

            'Incluir Registro na Tabela "tb_x_os_tipo_situacao"
            Insert_OS_Situacao(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(c1id_os), TextBox).Text), CType(pCampos(c1id_os), TextBox).Text, 0)), CInt(Convert.ToInt64(IIf(IsNumeric(CType(pCampos(c2id_os_sub), TextBox).Text), CType(pCampos(c2id_os_sub), TextBox).Text, 0))), iint_Tipo_Situacao_Os_Incluida, iint_Tipo_Situacao_Sub_Os_Enviada_Projeto)
            'Atualizar Registro na Tabela "tb_x_os_tipo_situacao"
            Update_Os_Tipo_Situacao_Os_Tipo_Situacao_Sub_Os(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(c1id_os), TextBox).Text), CType(pCampos(c1id_os), TextBox).Text, 0)), CInt(Convert.ToInt64(IIf(IsNumeric(CType(pCampos(c2id_os_sub), TextBox).Text), CType(pCampos(c2id_os_sub), TextBox).Text, 0))), iint_Tipo_Situacao_Os_Incluida, iint_Tipo_Situacao_Sub_Os_Enviada_Projeto, "Projeto")
            'Atualizar Data do Projeto
            Update_OS_Dt_Projeto(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(c1id_os), TextBox).Text), CType(pCampos(c1id_os), TextBox).Text, 0)), CInt(Convert.ToInt64(IIf(IsNumeric(CType(pCampos(c2id_os_sub), TextBox).Text), CType(pCampos(c2id_os_sub), TextBox).Text, 0))), 1, dtmProjeto)

            ' The situacao insert, the situacao update and the date update all run before this
            ' COMMIT. Any exception they raise reaches the Catch and the project row is rolled
            ' back with them.
            Adodb_Connection.Execute("COMMIT")

            'Atualizar Tabela Temporária deste Programa
            Save_Temporary_Table_Os_Projeto_Motivo(lngLast_Insert_ID)

            ' True is returned only after the commit and the temporary-table refresh with the new
            ' key.
            Return True
        Catch ex As Exception
            With Adodb_Connection
                ' ROLLBACK is sent in both branches. With provider errors the message shows the
                ' last one; otherwise the .NET message is shown.
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
            ' The caller gets False after the error message and the ROLLBACK.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Acts only when pId is positive and the user answers Yes; the dialog defaults to No. Returns
    ''' False for a non-positive id, a No answer or an error.
    ''' </summary>
    Public Function Delete_Os_Projeto(ByVal pId As Double) As Boolean
        Dim pstrComando As String = ""

        Try
            If pId > 0 Then
                If MessageBox.Show("Deseja excluir o registro selecionado?", Default_MessageBox_System, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    'Inicia transação
                    Adodb_Connection.Execute("START TRANSACTION")

                    'Excluir Registro na Tabela: "tb_x_os_projeto_motivo"
                    pstrComando = "DELETE FROM " & Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo & " WHERE `id_os_projeto` = " & pId
                    ' Motivo rows for the project are removed before the project row itself,
                    ' inside the same transaction, so no motivo row is left pointing at a deleted
                    ' id.
                    Adodb_Connection.Execute(pstrComando)

                    'Excluir Registro na Tabela: "tb_x_os_projeto"
                    pstrComando = "DELETE FROM " & Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Projeto & " WHERE `id` = " & pId
                    Adodb_Connection.Execute(pstrComando)

                    Adodb_Connection.Execute("COMMIT")
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            With Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
                ' Reached after the message and ROLLBACK, so every failure path returns False.
                Return False
            End With
        End Try
    End Function
    ''' <summary>
    ''' pstr_Navega chooses the filter. For example, "Next" with pId 10 yields WHERE 1 = 1 AND `id`
    ''' &gt; 10 ORDER BY `id` ASC LIMIT 0, 1, which is the next higher id. "First" and "Last" ignore
    ''' pId. Any other value gets no id filter and no ordering.
    ''' </summary>
    Public Function Load_Os_Projeto(ByVal pId As Double, ByRef pForm As Form, ByRef pCampos() As Control, ByRef pToolStripStatusLabel() As ToolStripStatusLabel, Optional ByVal pCriterio_Owner As String = "", Optional ByVal pstr_Navega As String = "Geral") As Boolean
        Dim pbln_Controle As Boolean = False
        Dim pstr_Campo As String = ""
        Dim plbl_Control As ToolStripStatusLabel = Nothing
        Dim pstr_Instrucao_SQL As String = ""
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Dim p_Load As New Falcon_Sup.Frm_Aguarde("Aguarde! Carregando: " & pForm.Text)

        Try
            p_Load.Show(pForm)

            'Carrega: Tabela
            pstr_Instrucao_SQL = "SELECT * FROM " & Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Projeto & " WHERE 1 = 1"
            If pstr_Navega = "Previous" Or pstr_Navega = "Geral" Or pstr_Navega = "Next" Then pstr_Instrucao_SQL &= " AND `id` " & IIf(pstr_Navega = "Previous", " < ", IIf(pstr_Navega = "Next", " > ", " = ")) & pId
            ' pCriterio_Owner is appended raw as an extra AND condition whenever it is not blank.
            pstr_Instrucao_SQL &= IIf(pCriterio_Owner.Trim <> "", "   AND " & pCriterio_Owner, "")
            If pstr_Navega = "Previous" Or pstr_Navega = "Last" Then pstr_Instrucao_SQL &= " ORDER BY `id` DESC LIMIT 0, 1"
            If pstr_Navega = "Next" Or pstr_Navega = "First" Then pstr_Instrucao_SQL &= " ORDER BY `id` ASC LIMIT 0, 1"
            ' Only a direct load clears the form first. Navigating past the last record leaves the
            ' current values on screen.
            If pstr_Navega = "Geral" Then Form_Clear(pForm)

            ' If Query_Consult returns False or the recordset is not open, pbln_Controle stays
            ' False.
            If Query_Consult(pstr_Instrucao_SQL, rs, True, True) Then
                With rs
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then

                            For Each _Campo In pCampos
                                pstr_Campo = Normaliza_Campo_Normal(_Campo.Name.ToString)

                                If TypeOf _Campo Is DateTimePicker Then
                                    ' The column is looked up by the control's normalized name, so
                                    ' each control in pCampos needs a matching column in the
                                    ' SELECT * result. A NULL date shows as 1900-01-01.
                                    CType(_Campo, DateTimePicker).Value = IIf(IsDBNull(.Fields(pstr_Campo).Value), "1900-01-01", .Fields(pstr_Campo).Value)

                                ElseIf TypeOf _Campo Is TextBox Then
                                    CType(_Campo, TextBox).Text = IIf(IsDBNull(.Fields(pstr_Campo).Value), "", .Fields(pstr_Campo).Value)
                                End If
                            Next

                            For Each _Campo In pToolStripStatusLabel
                                pstr_Campo = Normaliza_Campo_Normal(_Campo.Name.ToString)

                                If pstr_Campo = "dt_cadastro" Then
                                    ' A NULL dt_cadastro is shown as 01/01/1900 through the
                                    ' dd/MM/yyyy format.
                                    CType(_Campo, ToolStripStatusLabel).Text = "Cadastrado em: " & Format(IIf(IsDBNull(.Fields(pstr_Campo).Value), "1900-01-01", .Fields(pstr_Campo).Value), "dd/MM/yyyy")

                                ElseIf pstr_Campo = "usuario_data" Then
                                    'Último Movimento
                                    Call User_Last_Movement_ToolStripStatusLabel(plbl_Control, rs)
                                    CType(_Campo, ToolStripStatusLabel).Text = plbl_Control.Text
                                End If
                            Next
                            ' True means a row was found and copied into the controls.
                            pbln_Controle = True
                        Else
                            ' An empty result warns the user only for a direct load. Navigation
                            ' modes return False silently, which tells the caller there is no
                            ' further record.
                            If pstr_Navega = "Geral" Then
                                MessageBox.Show("Registro inválido, tente outro!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                pbln_Controle = False
                            End If
                        End If
                        .Close()
                    End If
                End With
            End If
            Return pbln_Controle
        Catch ex As Exception
            MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' The Finally block closes the wait form on every path, including the early returns
            ' and the Catch.
            rs = Nothing
            p_Load.Close()
            p_Load = Nothing
            plbl_Control = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Copies the motivo rows of one project into a table in the same database whose name is tmp_
    ''' plus the motivo table name with backticks removed. Rows already in that table are not
    ''' cleared here, so the copy is added to them.
    ''' </summary>
    Public Sub Load_Os_Projeto_Motivo(ByVal pId_Os_Projeto As Double)
        Dim pstrComando As String = ""

        Try
            'Inicia transação
            Adodb_Connection.Execute("START TRANSACTION")

            'Tabela Temporária
            pstrComando = "INSERT INTO " & Integracao.BD_Falcon & ".`tmp_" & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo.Replace("`", "") & "`(`id`,`id_os_projeto`,`id_tipo_motivo_projeto`,`ds_tipo_motivo_projeto`) (SELECT `id`,`id_os_projeto`,`id_tipo_motivo_projeto`,`ds_tipo_motivo_projeto` FROM " & Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo & " WHERE `id_os_projeto` = " & pId_Os_Projeto & ")"
            ' Only the four listed columns are copied, and only rows whose id_os_projeto equals
            ' the given project key.
            Adodb_Connection.Execute(pstrComando)

            ' Any exception before this point is caught below, shown, and rolled back. The Sub
            ' returns nothing, so the caller gets no signal of failure.
            Adodb_Connection.Execute("COMMIT")
        Catch ex As Exception
            With Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
        End Try
    End Sub
#End Region
#End Region
End Module
