' Records which equipe and which vehicle worked on each process operation, and reads that data
' back, all through the shared Adodb_Connection on the Integracao.BD_Falcon database.
' Insert_Processo_Equipe_Vei first checks the km field, then looks up the sigla and descricao of
' the vehicle and the equipe. Inside one transaction it writes a row for every DataGridView row,
' and after COMMIT it may add a movement for the selected row through Insert_Processo_Veiculo_Mov.
' The Get_Criterio_* helpers return WHERE fragments. The EXISTS variants only work when the outer
' query aliases its table as `lvw` or `peq`. Insert_OS_Situacao resolves the labels for a status
' and inserts a single row.
Imports Falcon_Dic.Clas_Pad_Pesq
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Mod_Head

Partial Public Module Mod_Ordem_Servico

    ''' <summary>
    ''' Returns True both after saving and when there is nothing to save, that is when pId_Veiculo
    ''' is not positive or no single equipe is chosen. Returns False only when the km check fails or
    ''' an exception is caught, so callers cannot tell a save from a skip.
    ''' </summary>
    Public Function Insert_Processo_Equipe_Vei(ByVal pId_Veiculo As Double, _
                                               ByRef pListView As ListView, _
                                               ByRef pDataGridView As DataGridView, _
                                               ByRef pchk_Informa_Saida As CheckBox, _
                                               ByRef pdtp_Hora_Saida As DateTimePicker, _
                                               ByRef ptxt_Km As TextBox, _
                                               ByRef plbl_Km_Anterior As Label) As Boolean

        Dim lId_Equipe As Double = 0

        Dim lSg_Equipe As String = ""
        Dim lDs_Equipe As String = ""
        Dim lSg_Veiculo As String = ""
        Dim lDs_Veiculo As String = ""

        ' Only a placeholder; it gets a real value in the departure branch before it is used.
        Dim lDt_MovInformada As DateTime = CDate("00:00:00")
        Dim lKm_MovInformada As Integer = 0
        Dim lKm_Anterior_MovInformada As Integer = 0
        Dim lId_Processo_Operacao_Linha As Double = 0
        Dim lId_Processo_Operacao As Double = 0

        Dim lInsere_Sql As String = ""


        Dim mensagem As String = ""
        Dim ok As Boolean
        ok = True
        Try


            ' The km is checked only when the departure box is ticked, because the km is read only
            ' in that same branch further down.
            If pchk_Informa_Saida.Checked = True Then
                Dim ctrls(0) As Control
                ctrls(0) = ptxt_Km
                mensagem = TestarCampos(ctrls)
                If mensagem.Length > 0 Then
                    MessageBox.Show(mensagem, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ok = False
                End If
            End If

            If ok = True Then
                ' Zero or negative ids leave before any lookup or transaction, and the caller is
                ' told the call succeeded.
                If Not pId_Veiculo > 0 Then
                    Return True
                End If

                ' The vehicle and equipe labels are read before START TRANSACTION, so these reads
                ' are not part of the transaction.
                lSg_Veiculo = GetValorCampoTabela("`sigla`", _
                                              Integracao.BD_Falcon & "." & istrTabela_Veiculo, _
                                              "`id` = " & pId_Veiculo, "", False)


                lDs_Veiculo = GetValorCampoTabela("`descricao`", _
                                              Integracao.BD_Falcon & "." & istrTabela_Veiculo, _
                                              "`id` = " & pId_Veiculo, "", False)

                ' Checked items win over the selection, but only when exactly one is checked.
                ' Example: two checked and one selected gives CheckedItems.Count = 2, so the
                ' ElseIf uses the selected item. Zero or several of both leaves lId_Equipe at 0,
                ' and nothing is inserted.
                With pListView
                    If .CheckedItems.Count = 1 Then
                        ' The item Name holds the id. A non-numeric Name yields 0, which skips the
                        ' whole insert block below.
                        lId_Equipe = IIf(IsNumeric(.CheckedItems(0).Name.ToString), .CheckedItems(0).Name.ToString, 0)
                    ElseIf .SelectedItems.Count = 1 Then
                        lId_Equipe = IIf(IsNumeric(.SelectedItems(0).Name.ToString), .SelectedItems(0).Name.ToString, 0)
                    End If
                End With

                If lId_Equipe > 0 Then

                    lSg_Equipe = GetValorCampoTabela("`sigla`", _
                                                  Integracao.BD_Falcon & "." & istrTabela_Equipe, _
                                                  "`id` = " & lId_Equipe, "", False)


                    lDs_Equipe = GetValorCampoTabela("`descricao`", _
                                                  Integracao.BD_Falcon & "." & istrTabela_Equipe, _
                                                  "`id` = " & lId_Equipe, "", False)


                    '################ INICIO (TRANSACTION)
                    Adodb_Connection.Execute("START TRANSACTION")

                    ' The selected row only sets the operation used for the later movement. The
                    ' inserts below cover every row, whatever the selection.
                    With pDataGridView
                        If .SelectedRows.Count = 1 Then
                            lId_Processo_Operacao = IIf(IsNumeric(.SelectedRows(0).Cells("id_processo_operacao").Value),
                                                        .SelectedRows(0).Cells("id_processo_operacao").Value, 0)
                        End If


                        ' Each grid row gives one INSERT with the same equipe and vehicle values.
                        ' A row with a non-numeric id_processo_operacao is still inserted, with 0.
                        For i As Integer = 0 To .Rows.Count - 1
                            lId_Processo_Operacao_Linha = IIf(IsNumeric(.Rows(i).Cells("id_processo_operacao").Value),
                                                    .Rows(i).Cells("id_processo_operacao").Value, 0)


                            ' Uses the MySQL INSERT ... SET form. Both timestamps come from the
                            ' server clock, not the client.
                            lInsere_Sql = "INSERT INTO " & Integracao.BD_Falcon & "." & istrTabela_Processo_Equipe_Vei & " SET "
                            lInsere_Sql = lInsere_Sql & "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                            lInsere_Sql = lInsere_Sql & ", `id_processo_operacao` = " & lId_Processo_Operacao_Linha
                            lInsere_Sql = lInsere_Sql & ", `id_equipe` = " & lId_Equipe
                            lInsere_Sql = lInsere_Sql & ", `sg_equipe` = " & Set_String_MySql_Id(lId_Equipe, lSg_Equipe, True)
                            lInsere_Sql = lInsere_Sql & ", `ds_equipe` = " & Set_String_MySql_Id(lId_Equipe, lDs_Equipe, True)
                            lInsere_Sql = lInsere_Sql & ", `dt_processo_vei` = CURRENT_TIMESTAMP()"
                            lInsere_Sql = lInsere_Sql & ", `id_veiculo` = " & pId_Veiculo
                            lInsere_Sql = lInsere_Sql & ", `sg_veiculo` = " & Set_String_MySql_Id(pId_Veiculo, lSg_Veiculo, True)
                            lInsere_Sql = lInsere_Sql & ", `ds_veiculo` = " & Set_String_MySql_Id(pId_Veiculo, lDs_Veiculo, True)
                            lInsere_Sql = lInsere_Sql & ", `ativo` = 1"

                            ' The returned text is added straight after `ativo` = 1, so whatever
                            ' it returns becomes part of the SET list.
                            lInsere_Sql = lInsere_Sql & Set_User_Table_Name("", "")

                            Adodb_Connection.Execute(lInsere_Sql)

                        Next
                    End With

                    '################ FIM
                    Adodb_Connection.Execute("COMMIT")



                    ' Runs after COMMIT, so the movement is not part of the transaction that holds
                    ' the inserts above.
                    If lId_Processo_Operacao > 0 Then

                        If pchk_Informa_Saida.Checked = True Then
                            ' Joins the server date from Get_Date_Hour_MySQL with only the
                            ' picker's hour and minute. Example: server date D and a picker set to
                            ' 14:35:50 give "D 14:35", and the seconds are dropped.
                            lDt_MovInformada = CDate(Get_Date_Hour_MySQL.Date & " " & Format(pdtp_Hora_Saida.Value, "HH:mm"))
                            ' Non-numeric text becomes 0 for both the new km and the previous km
                            ' shown in the label.
                            lKm_MovInformada = IIf(IsNumeric(ptxt_Km.Text), ptxt_Km.Text, 0)
                            lKm_Anterior_MovInformada = IIf(IsNumeric(plbl_Km_Anterior.Text), plbl_Km_Anterior.Text, 0)

                            Insert_Processo_Veiculo_Mov(lId_Processo_Operacao,
                                                            pId_Veiculo,
                                                            lDt_MovInformada,
                                                            1,
                                                            lKm_MovInformada,
                                                            lKm_Anterior_MovInformada)
                        End If

                    End If

                End If

                Return True
            Else
                Return False
            End If

        Catch ex As Exception

            ' Any failure rolls back. Only errors reported through the ADODB connection also reset
            ' the AUTO_INCREMENT.
            If Adodb_Connection.Errors.Count > 0 Then
                ' Shows the description of the last entry in the connection's Errors collection.
                MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                Call Adodb_Connection.Execute("ROLLBACK")

                Call Adodb_Connection.Execute("ALTER TABLE " & Integracao.BD_Falcon & "." & istrTabela_Processo_Equipe_Vei & " AUTO_INCREMENT = 1")
            Else
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Call Adodb_Connection.Execute("ROLLBACK")
            End If
            Return False

        End Try

    End Function

    ''' <summary>
    ''' pCriterio is passed unchanged to Load_ListView_Simples, with id_equipe as the key column and
    ''' sg_equipe and ds_equipe as both the query and description lists.
    ''' </summary>
    Public Sub Carrega_LisView_Processo_Equipe(ByRef pListView_Processo_Equipe As ListView, ByVal pTamanho As Integer, Optional ByVal pCriterio As String = "")
        Dim lCampos_Consulta() As String = {"`sg_equipe`", "`ds_equipe`"}
        Dim lCampos_Descricao() As String = {"`sg_equipe`", "`ds_equipe`"}

        Dim lCriterio As String = pCriterio

        Load_ListView_Simples(pListView_Processo_Equipe, Integracao.BD_Falcon, lCriterio, "`id_equipe`",
                              "`sg_equipe`", "", False, lCampos_Consulta, lCampos_Descricao, False, pTamanho)


    End Sub

    ''' <summary>
    ''' Builds an id filter from the item Names, preferring checked items over selected ones.
    ''' Example: checked items "3" and "7" give "`id_equipe` IN(3,7) ". With nothing chosen it
    ''' returns "`id_equipe` = 0", which matches only id 0.
    ''' </summary>
    Public Function Get_Criterio_ListView_Equipe(ByRef pListView_Equipe As ListView) As String
        Dim lCrit As String = ""
        With pListView_Equipe
            If .CheckedItems.Count > 0 Then
                For i As Integer = 0 To .CheckedItems.Count - 1
                    ' The comma is added only once lCrit already holds an id, so the list never
                    ' starts with a separator.
                    lCrit = lCrit & IIf(lCrit.Trim <> "", ",", "") & .CheckedItems(i).Name.ToString
                Next
            ElseIf .SelectedItems.Count > 0 Then
                For i As Integer = 0 To .SelectedItems.Count - 1
                    lCrit = lCrit & IIf(lCrit.Trim <> "", ",", "") & .SelectedItems(i).Name.ToString
                Next
            End If
        End With

        If lCrit.Trim <> "" Then
            lCrit = "`id_equipe` IN(" & lCrit & ") "
        Else
            lCrit = "`id_equipe` = 0"
        End If

        Return lCrit
    End Function

    Public Function Get_Criterio_ListView_Existe_Processo_Equipe() As String
        ' Only valid inside a query whose table is aliased `lvw` and has an `id` column.
        Return "EXISTS (SELECT 1 FROM " & Integracao.BD_Falcon & "." & istrTabela_Processo_Equipe & " `pe` WHERE `pe`.`id_equipe` = `lvw`.`id`)"
    End Function

    Public Function Get_Criterio_ListView_Existe_Processo_Equipe_Col() As String
        ' Same shape as the fragment above, but it checks istrTabela_Processo_Equipe_Col under the
        ' alias `pe_col`.
        Return "EXISTS (SELECT 1 FROM " & Integracao.BD_Falcon & "." & istrTabela_Processo_Equipe_Col & " `pe_col` WHERE `pe_col`.`id_equipe` = `lvw`.`id`)"
    End Function

    Public Sub Load_Os_Processo_Operacao_Equipe_Os(ByRef pDataGridView As DataGridView, ByVal pCriterio As String)

        ' The source table name comes from the grid control's Name through Normalize_Table_Name,
        ' so renaming the control changes which table is loaded.
        Carrega_DataGrid_Fill(pDataGridView, Integracao.BD_Falcon, Integracao.BD_Falcon, Normalize_Table_Name(pDataGridView.Name.ToString), "", pCriterio)
        ' Sizes columns to the cells currently on screen, so rows scrolled out of view do not
        ' affect the widths.
        pDataGridView.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)

    End Sub

    ''' <summary>
    ''' The outer query must alias its table as `peq`. The fragment only matches vehicle rows whose
    ''' `situacao` is 1.
    ''' </summary>
    Public Function Get_Criterio_Processo_Equipe_Processo_Equipe_Vei() As String
        Return "EXISTS (SELECT 1 FROM " & Integracao.BD_Falcon & "." & istrTabela_Processo_Equipe_Vei &
                            " `pev` " &
                           "WHERE `pev`.`id_equipe` = `peq`.`id_equipe` AND `pev`.`situacao`= 1" &
                        ")"
    End Function

    ''' <summary>
    ''' There is no Try block and no transaction here, so any lookup or insert error goes up to the
    ''' caller, and the insert commits under the connection's own settings.
    ''' </summary>
    Public Sub Insert_OS_Situacao(ByVal pId As Double, ByVal pId_Sub As Integer, ByVal pId_Tipo_Situacao_OS As Integer, ByVal pId_Tipo_Situacao_Sub_Os As Integer)
        Dim lSql_Ins As String = ""

        Dim lSg_Tipo_Situacao_Os As String = ""
        Dim lDs_Tipo_Situacao_Os As String = ""
        Dim lSg_Tipo_Situacao_Sub_Os As String = ""
        Dim lDs_Tipo_Situacao_Sub_Os As String = ""

        ' Each label is looked up by id and passed through Set_String_MySql_Id. The result is
        ' placed in the SQL below without extra quoting. Unlike the inserts above, the last
        ' argument is False here, and GetValorCampoTabela gets True.
        lSg_Tipo_Situacao_Os = Set_String_MySql_Id(pId_Tipo_Situacao_OS, GetValorCampoTabela("sigla",
                                                       Integracao.BD_Falcon & "." & istrTabela_Tipo_Situacao_Os,
                                                       "`id` = " & pId_Tipo_Situacao_OS, "", True), False)

        lDs_Tipo_Situacao_Os = Set_String_MySql_Id(pId_Tipo_Situacao_OS, GetValorCampoTabela("descricao",
                                                       Integracao.BD_Falcon & "." & istrTabela_Tipo_Situacao_Os,
                                                       "`id` = " & pId_Tipo_Situacao_OS, "", True), False)

        lSg_Tipo_Situacao_Sub_Os = Set_String_MySql_Id(pId_Tipo_Situacao_Sub_Os, GetValorCampoTabela("sigla",
                                                       Integracao.BD_Falcon & "." & istrTabela_Tipo_Situacao_Sub_Os,
                                                       "`id` = " & pId_Tipo_Situacao_Sub_Os, "", True), False)

        lDs_Tipo_Situacao_Sub_Os = Set_String_MySql_Id(pId_Tipo_Situacao_Sub_Os, GetValorCampoTabela("descricao",
                                                       Integracao.BD_Falcon & "." & istrTabela_Tipo_Situacao_Sub_Os,
                                                       "`id` = " & pId_Tipo_Situacao_Sub_Os, "", True), False)


        ' One status row per call, with id_os and id_os_sub taken as given. dt_situacao and
        ' dt_cadastro both come from the server's CURRENT_TIMESTAMP().
        lSql_Ins = "INSERT INTO " & Integracao.BD_Falcon & "." & istrTabela_Os_Situacao &
                    " SET  " &
                    " `id_os` = " & pId &
                    ", `id_os_sub` = " & pId_Sub &
                    ", `dt_situacao` = CURRENT_TIMESTAMP()" &
                    ", `id_tipo_situacao_os` = " & pId_Tipo_Situacao_OS &
                    ", `sg_tipo_situacao_os` = " & lSg_Tipo_Situacao_Os &
                    ", `ds_tipo_situacao_os` = " & lDs_Tipo_Situacao_Os &
                    ", `id_tipo_situacao_sub_os` = " & pId_Tipo_Situacao_Sub_Os &
                    ", `sg_tipo_situacao_sub_os` = " & lSg_Tipo_Situacao_Sub_Os &
                    ", `ds_tipo_situacao_sub_os` = " & lDs_Tipo_Situacao_Sub_Os &
                    ", `dt_cadastro` = CURRENT_TIMESTAMP()" &
                    Set_User_Table_Name("", "")

        ' Runs at once on the shared connection. If a transaction is already open on that
        ' connection, this insert joins it.
        Adodb_Connection.Execute(lSql_Ins)

    End Sub

End Module
