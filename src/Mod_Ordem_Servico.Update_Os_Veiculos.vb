' Keeps the service-order rows in the `Falcon` database in step with their status and dates,
' checks team and collaborator links, and fills the vehicle and use-type ListViews with SQL
' filters. Every update builds SQL text, places the output of Mod_Head.Set_User_Table_Name between
' the SET list and the WHERE clause, targets one row by `id` plus `id_sub`, and runs it on
' Clas_MySQL.Adodb_Connection. The three Valida_ functions return False when an exception is
' raised. Get_Criterio_Tipo_Uso_Veiculo turns the use types ticked by
' Carrega_Tipo_Uso_Veiculo_Operacao (or by the user) into a filter that Carrega_Veiculos_Patio can
' combine, and both vehicle lists load through Load_Veiculo_ListView.
Imports System.Windows.Forms
Imports Falcon_Sup

Partial Public Module Mod_Ordem_Servico

#Region "Update"
    ''' <summary>
    ''' Sets the status and sub-status of one service order and, depending on pTipo, one workflow
    ''' flag column. An id of zero or less leaves that status untouched. If neither id is positive
    ''' and pTipo is not a known value, the SET list stays empty and no statement runs.
    ''' </summary>
    Public Sub Update_Os_Tipo_Situacao_Os_Tipo_Situacao_Sub_Os(pId As Double, pId_Sub As Integer, pId_Tipo_Situacao_OS As Integer, pId_Tipo_Situacao_Sub_Os As Integer, pTipo As String)
        Dim strSql As String = ""
        Dim strSql_Set As String = ""

        Dim strSigla_Tipo_Situacao_OS As String = ""
        Dim strDescricao_Tipo_Situacao_OS As String = ""

        Dim strSigla_Tipo_Situacao_Sub_Os As String = ""
        Dim strDescricao_Tipo_Situacao_Sub_Os As String = ""

        Dim iint_Projeto As Integer = 0
        Dim iint_Operacao As Integer = 0
        Dim iint_Agendamento As Integer = 0


        ' The acronym and description are copied into the row next to the id. They are read from
        ' the status table and passed through Set_String_MySql_Id, and the result is later
        ' appended right after "=" with no quotes added here.
        If pId_Tipo_Situacao_OS > 0 Then
            strSigla_Tipo_Situacao_OS = Clas_Main.Set_String_MySql_Id(pId_Tipo_Situacao_OS,
                                                                      Clas_Main.GetValorCampoTabela(
                                                                        "sigla",
                                                                        Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Os,
                                                                        "`id` = " & pId_Tipo_Situacao_OS,
                                                                        "", True), False)
            strDescricao_Tipo_Situacao_OS = Clas_Main.Set_String_MySql_Id(pId_Tipo_Situacao_OS,
                                                                            Clas_Main.GetValorCampoTabela(
                                                                            "descricao",
                                                                            Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Os,
                                                                            "`id` = " & pId_Tipo_Situacao_OS,
                                                                                    "", True), False)
        End If

        If pId_Tipo_Situacao_Sub_Os > 0 Then
            strSigla_Tipo_Situacao_Sub_Os = Clas_Main.Set_String_MySql_Id(pId_Tipo_Situacao_Sub_Os,
                                                                          Clas_Main.GetValorCampoTabela(
                                                                            "sigla",
                                                                            Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Sub_Os,
                                                                            "`id` = " & pId_Tipo_Situacao_Sub_Os,
                                                                            "", True), False)
            strDescricao_Tipo_Situacao_Sub_Os = Clas_Main.Set_String_MySql_Id(pId_Tipo_Situacao_Sub_Os,
                                                                                Clas_Main.GetValorCampoTabela(
                                                                                "descricao",
                                                                                Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Sub_Os,
                                                                                        "`id` = " & pId_Tipo_Situacao_Sub_Os,
                                                                                        "", True), False)
        End If

        ' Maps pTipo to a flag value. "Projeto" gives 1 when the sub-status is the sent-to-project
        ' one, 2 when it is the closed-project one, and 0 otherwise. "Liberar" gives 1 and
        ' "Em_Operacao" gives 2, each only when the sub-status matches its own constant and 0
        ' otherwise. "Agendar_1" and "Agendar_2" give 1 and 2 unconditionally.
        If pTipo = "Projeto" Then
            iint_Projeto = IIf(pId_Tipo_Situacao_Sub_Os = iint_Tipo_Situacao_Sub_Os_Enviada_Projeto, 1, IIf(pId_Tipo_Situacao_Sub_Os = iint_Tipo_Situacao_Sub_Os_Encerrado_Projeto, 2, 0))
        ElseIf pTipo = "Liberar" Then
            iint_Operacao = IIf(pId_Tipo_Situacao_Sub_Os = iint_Tipo_Situacao_Sub_Os_Liberada_Operacao, 1, 0)
        ElseIf pTipo = "Em_Operacao" Then
            iint_Operacao = IIf(pId_Tipo_Situacao_Sub_Os = iint_Tipo_Situacao_Sub_Os_Em_Operacao, 2, 0)
        ElseIf pTipo = "Agendar_1" Then
            iint_Agendamento = 1
        ElseIf pTipo = "Agendar_2" Then
            iint_Agendamento = 2
        End If

        strSql_Set = ""

        ' Each fragment is prefixed with a comma only when the list already holds text, so the
        ' first assignment has none. Any pTipo starting with "Agendar" writes `agendamento`, so
        ' for example "Agendar_9" writes `agendamento` = 0.
        If pTipo = "Projeto" Then
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `projeto` = " & iint_Projeto
        ElseIf pTipo = "Liberar" Then
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `operacao` = " & iint_Operacao
        ElseIf pTipo = "Em_Operacao" Then
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `operacao` = " & iint_Operacao
        ElseIf Left(pTipo, 7) = "Agendar" Then
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `agendamento` = " & iint_Agendamento
        End If

        If pId_Tipo_Situacao_OS > 0 Then
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `id_tipo_situacao_os` = " & pId_Tipo_Situacao_OS
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `sg_tipo_situacao_os` = " & strSigla_Tipo_Situacao_OS
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `ds_tipo_situacao_os` = " & strDescricao_Tipo_Situacao_OS
        End If

        If pId_Tipo_Situacao_Sub_Os > 0 Then
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `id_tipo_situacao_sub_os` = " & pId_Tipo_Situacao_Sub_Os
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `sg_tipo_situacao_sub_os` = " & strSigla_Tipo_Situacao_Sub_Os
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & " `ds_tipo_situacao_sub_os` = " & strDescricao_Tipo_Situacao_Sub_Os
        End If

        ' The status timestamp is refreshed whenever either status changes, but not for a
        ' flag-only update. For example, pTipo "Projeto" with the sent-to-project sub-status and
        ' no main status yields `projeto` = 1, the three sub-status columns and `dt_situacao`.
        If pId_Tipo_Situacao_OS > 0 Or pId_Tipo_Situacao_Sub_Os > 0 Then
            strSql_Set = strSql_Set & IIf(strSql_Set.Trim <> "", ",", "") & "  `dt_situacao` = CURRENT_TIMESTAMP()"
        End If

        ' The update runs only when at least one assignment was built.
        If strSql_Set.Trim <> "" Then
            strSql = "UPDATE " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os & " SET " & strSql_Set
            strSql = strSql & Mod_Head.Set_User_Table_Name("", "")
            strSql = strSql & " WHERE   `id` = " & pId _
                            & " AND  `id_sub` = " & pId_Sub

            Clas_MySQL.Adodb_Connection.Execute(strSql)
        End If
    End Sub

    ''' <summary>
    ''' Writes the project start date when pProjeto is 1 and the end date when it is 2, the same
    ''' values the status update stores in `projeto`. A pProjeto of zero or less skips the update
    ''' entirely.
    ''' </summary>
    Public Sub Update_OS_Dt_Projeto(pId As Double, pId_Sub As Integer, pProjeto As Integer, pDt_Projeto As Date)
        Dim strSql As String = ""

        If pProjeto > 0 Then
            strSql = "UPDATE " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os & " SET "
            If pProjeto = 1 Then
                ' The date is formatted by Set_Date_MySql and wrapped in single quotes here.
                strSql = strSql & "`dt_projeto_ini` = '" & Clas_Main.Set_Date_MySql(pDt_Projeto, True) & "'"
            ElseIf pProjeto = 2 Then
                strSql = strSql & "`dt_projeto_fim` = '" & Clas_Main.Set_Date_MySql(pDt_Projeto, True) & "'"
            End If
            strSql = strSql & Mod_Head.Set_User_Table_Name("", "")
            strSql = strSql & " WHERE   `id` = " & pId _
                            & " AND  `id_sub` = " & pId_Sub

            Clas_MySQL.Adodb_Connection.Execute(strSql)
        End If
    End Sub

    ''' <summary>
    ''' Stamps the release date on the order identified by pId and pId_Sub, using the same quoted
    ''' Set_Date_MySql formatting as the project dates.
    ''' </summary>
    Public Sub Update_OS_Dt_Liberacao(pId As Double, pId_Sub As Integer, pDt_Liberacao As Date)
        Dim strSql As String = ""

        strSql = "UPDATE " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os & " SET "
        strSql = strSql & "`dt_liberacao` = '" & Clas_Main.Set_Date_MySql(pDt_Liberacao, True) & "'"
        strSql = strSql & Mod_Head.Set_User_Table_Name("", "")
        strSql = strSql & " WHERE   `id` = " & pId _
                        & " AND  `id_sub` = " & pId_Sub

        Clas_MySQL.Adodb_Connection.Execute(strSql)
    End Sub

    ''' <summary>
    ''' Stamps the cancellation date. It follows the same pattern as the release date and is
    ''' independent of the status columns, so the caller sets the status separately.
    ''' </summary>
    Public Sub Update_OS_Dt_Cancelamento(pId As Double, pId_Sub As Integer, pDt_Cancelamento As Date)
        Dim strSql As String = ""

        strSql = "UPDATE " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os & " SET "
        strSql = strSql & "`dt_cancelamento` = '" & Clas_Main.Set_Date_MySql(pDt_Cancelamento, True) & "'"
        strSql = strSql & Mod_Head.Set_User_Table_Name("", "")
        strSql = strSql & " WHERE   `id` = " & pId _
                        & " AND  `id_sub` = " & pId_Sub

        Clas_MySQL.Adodb_Connection.Execute(strSql)
    End Sub

    ''' <summary>
    ''' Stamps the scheduling date. It is independent of the `agendamento` flag written by the
    ''' status update.
    ''' </summary>
    Public Sub Update_OS_Dt_Agendamento(pId As Double, pId_Sub As Integer, pDt_Agendamento As Date)
        Dim strSql As String = ""

        strSql = "UPDATE " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os & " SET "
        strSql = strSql & "`dt_agendamento` = '" & Clas_Main.Set_Date_MySql(pDt_Agendamento, True) & "'"
        strSql = strSql & Mod_Head.Set_User_Table_Name("", "")
        strSql = strSql & " WHERE   `id` = " & pId _
                        & " AND  `id_sub` = " & pId_Sub

        Clas_MySQL.Adodb_Connection.Execute(strSql)
    End Sub
#End Region

    ''' <summary>
    ''' Reports whether the collaborator has any row in the team-member table under a team other
    ''' than pId_Equipe. A lookup error yields False, the same answer as "not in another team".
    ''' </summary>
    Public Function Valida_Colaborador_Outra_Equipe(pId_Equipe As Double, pId_Colaborador As Double) As Boolean
        Dim strSql As String = ""
        Dim dtrConsulta As New ADODB.Recordset

        Try
            Return (Clas_Main.VerificaRegistroTabela("`id`",
                                               Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Equipe_Col,
                                               "`id_colaborador` = " & pId_Colaborador & " AND `id_equipe` <> " & pId_Equipe))
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when any collaborator registered to the team (per Get_Criterio_Id_Equipe)
    ''' already appears in the ListView, matched on the item's Name.
    ''' </summary>
    Public Function Valida_Equipe_Col_Existe_ListView(pId_Equipe As Double, ByRef pListView_Equipe_Col As ListView) As Boolean
        Dim iint_Index As Integer = 0
        Dim idbl_Id_Col As Double = 0
        Dim bln_Existe As Boolean = False
        Dim strSql As String = ""
        Dim dtrConsulta As New ADODB.Recordset

        Try
            strSql = "SELECT * FROM " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Equipe_Col _
                        & " WHERE " & Mod_Ordem_Servico.Get_Criterio_Id_Equipe(pId_Equipe)

            If Clas_MySQL.Query_Consult(strSql, dtrConsulta, True, True) Then
                With dtrConsulta
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            Do While Not .EOF
                                ' A NULL collaborator id becomes 0.
                                idbl_Id_Col = IIf(IsDBNull(.Fields("id_colaborador").Value) = True, 0, .Fields("id_colaborador").Value)

                                For iint_Index = 0 To pListView_Equipe_Col.Items.Count - 1
                                    ' The Double is compared with the item's Name string, which VB
                                    ' converts to a number. A non-numeric Name raises a conversion
                                    ' error, and the Catch turns that into False.
                                    If idbl_Id_Col = pListView_Equipe_Col.Items(iint_Index).Name Then
                                        bln_Existe = True
                                        ' On a match the recordset jumps to its last row and the
                                        ' index is pushed past the end. This ends the inner For,
                                        ' and the MoveNext that follows reaches EOF, which ends
                                        ' the outer loop after the first hit.
                                        .MoveLast()

                                        iint_Index = pListView_Equipe_Col.Items.Count
                                    End If
                                Next
                                .MoveNext()
                            Loop

                            ' This close only happens when rows were found. The Finally block
                            ' closes the recordset on every other path, including errors.
                            .Close()
                        End If
                    End If
                End With
            End If

            Return bln_Existe
        Catch ex As Exception
            Return False
        Finally
            If dtrConsulta IsNot Nothing AndAlso dtrConsulta.State = ADODB.ObjectStateEnum.adStateOpen Then
                dtrConsulta.Close()
            End If
            dtrConsulta = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Checks whether any process-team row, with the table aliased `peq`, fails the condition built
    ''' by Get_Criterio_Processo_Equipe_Processo_Equipe_Vei. The negation is prepended as plain
    ''' text, so the condition must stand as one expression. Any error returns False.
    ''' </summary>
    Public Function Valida_Existe_Equipes_Alocadas_Sem_Veiculo() As Boolean
        Try
            Return (Clas_Main.VerificaRegistroTabela("`id`",
                                               Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Processo_Equipe & " `peq`",
                                               "" & " NOT " & Mod_Ordem_Servico.Get_Criterio_Processo_Equipe_Processo_Equipe_Vei()))
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub Carrega_Tipo_Uso_Veiculo_Operacao(ByRef plvw_Tipo_Uso_Veiculo As ListView)
        Dim idbl_Id As Double = 0
        Dim strCod_Tipo_Uso As String = ""

        ' Fills the use-type list keyed by `id`, showing `descricao`, before the pre-check pass
        ' below.
        Clas_Pad_Pesq.Load_ListView_Simples(plvw_Tipo_Uso_Veiculo,
            Clas_Main.Integracao.BD_Falcon,
            "",
            "id",
            "descricao",
            "",
            False,
            {"descricao"},
            {"descricao"}, False, 500)

        With plvw_Tipo_Uso_Veiculo
            If .Items.Count > 0 Then
                For iint_Index As Integer = 0 To .Items.Count - 1
                    ' A non-numeric item Name becomes id 0, whose acronym lookup is not expected
                    ' to match a row.
                    idbl_Id = Convert.ToDouble(IIf(IsNumeric(.Items(iint_Index).Name.ToString) = True, .Items(iint_Index).Name.ToString, 0))

                    ' The table is resolved from the ListView's own Name, so renaming the control
                    ' changes which table is read. One query runs per item.
                    strCod_Tipo_Uso = Clas_Main.GetValorCampoTabela("sigla",
                                                                       Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(plvw_Tipo_Uso_Veiculo.Name.ToString),
                                                                       "`id` = " & idbl_Id, "", True)

                    ' Use types whose acronym starts with "O" start ticked. For example, acronym
                    ' "OP" is checked and "AD" is not, so the default filter from
                    ' Get_Criterio_Tipo_Uso_Veiculo covers them.
                    If Left(strCod_Tipo_Uso, 1) = "O" Then
                        .Items(iint_Index).Checked = True
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Yard vehicles are the ones matching the use-type filter and NOT matching the
    ''' vehicle-in-operation filter. For example, "`id_tipo_uso_veiculo` IN(1,3)" and "X" give
    ''' "`id_tipo_uso_veiculo` IN(1,3) AND NOT X". With no use-type filter only " NOT X" is used,
    ''' and with both filters empty the criterion is empty. NOT attaches to the text as given, so a
    ''' compound operation filter needs its own parentheses.
    ''' </summary>
    Public Sub Carrega_Veiculos_Patio(ByRef plvw_Vw_Veiculo_Operacao_No_Patio As ListView, _
                                      Optional ByVal pCriterio_Tipo_Uso As String = "", _
                                      Optional ByVal pCriterio_Veiculo_Operacao As String = "")
        Dim strCriterio_Veiculo As String = ""

        If pCriterio_Tipo_Uso.Trim <> "" Then
            strCriterio_Veiculo = pCriterio_Tipo_Uso & _
                                        IIf(pCriterio_Veiculo_Operacao.Trim <> "", _
                                            " AND NOT " & pCriterio_Veiculo_Operacao, _
                                            "")
        Else
            strCriterio_Veiculo = IIf(pCriterio_Veiculo_Operacao.Trim <> "", " NOT " & pCriterio_Veiculo_Operacao, "")
        End If

        Load_Veiculo_ListView(plvw_Vw_Veiculo_Operacao_No_Patio, strCriterio_Veiculo)
    End Sub

    Public Sub Carrega_Processo_Equipe(ByRef plvw_Processo_Equipe As ListView)
        ' Lists only process teams whose `situacao` is 1.
        Carrega_LisView_Processo_Equipe(plvw_Processo_Equipe, 300, "`situacao` = 1")
    End Sub

    ''' <summary>
    ''' Vehicles in use are those matching both filters. Unlike the yard list, the operation filter
    ''' is not negated here. The two filters are joined with AND only when both are non-empty, so
    ''' either may be omitted.
    ''' </summary>
    Public Sub Carrega_Veiculos_Uso(ByRef plvw_Vw_Veiculo_Operacao_Em_Uso As ListView, _
                                    Optional ByVal pCriterio_Processo_Equipe As String = "", _
                                    Optional ByVal pCriterio_Veiculo_Operacao As String = "")
        Load_Veiculo_ListView(plvw_Vw_Veiculo_Operacao_Em_Uso, _
                              pCriterio_Processo_Equipe & _
                              IIf(pCriterio_Veiculo_Operacao.Trim <> "", IIf(pCriterio_Processo_Equipe.Trim <> "", " AND ", "") & pCriterio_Veiculo_Operacao, ""))
    End Sub

    ''' <summary>
    ''' Both vehicle lists load through this routine, so they share the same key (`id`), caption
    ''' (`descricao`) and extra fields (`indicativo`, `placa`, `sigla`).
    ''' </summary>
    Public Sub Load_Veiculo_ListView(ByRef plvw_Veiculo As ListView, ByVal pCriterio As String)
        Call Clas_Pad_Pesq.Load_ListView_Simples(plvw_Veiculo, _
                                                 Clas_Main.Integracao.BD_Falcon, _
                                                 pCriterio, _
                                                 "id", "descricao", "", True, _
                                                 {"indicativo", "placa", "sigla"}, _
                                                 {"indicativo"}, True, 500)
    End Sub

    ''' <summary>
    ''' Builds an IN filter on `id_tipo_uso_veiculo` from the ticked items, falling back to the
    ''' selected items only when nothing is ticked, so any tick overrides the selection. Non-numeric
    ''' or non-positive Names are skipped. For example, ticked Names "2", "5" and "x" give
    ''' "`id_tipo_uso_veiculo` IN(2,5)". With no usable ids the result is an empty string, which the
    ''' yard loader treats as no use-type filter.
    ''' </summary>
    Public Function Get_Criterio_Tipo_Uso_Veiculo(ByRef plvw_Tipo_Uso_Veiculo As ListView) As String
        Dim idbl_Id As Double = 0
        Dim strId_Tipo_Uso_Veiculo As String = ""
        Dim strCriterio_Tipo_Uso_Veiculo As String = ""

        With plvw_Tipo_Uso_Veiculo
            If .CheckedItems.Count > 0 Then
                For iint_Index As Integer = 0 To .CheckedItems.Count - 1
                    idbl_Id = Convert.ToDouble(IIf(IsNumeric(.CheckedItems(iint_Index).Name.ToString), .CheckedItems(iint_Index).Name.ToString, 0))

                    If idbl_Id > 0 Then
                        strId_Tipo_Uso_Veiculo = strId_Tipo_Uso_Veiculo & _
                                                 IIf(strId_Tipo_Uso_Veiculo.Trim <> "", ",", "") & idbl_Id
                    End If
                Next
            ElseIf .SelectedItems.Count > 0 Then
                For iint_Index As Integer = 0 To .SelectedItems.Count - 1
                    idbl_Id = Convert.ToDouble(IIf(IsNumeric(.SelectedItems(iint_Index).Name.ToString), .SelectedItems(iint_Index).Name.ToString, 0))

                    If idbl_Id > 0 Then
                        strId_Tipo_Uso_Veiculo = strId_Tipo_Uso_Veiculo & _
                                                 IIf(strId_Tipo_Uso_Veiculo.Trim <> "", ",", "") & idbl_Id
                    End If
                Next
            End If
        End With

        If strId_Tipo_Uso_Veiculo.Trim <> "" Then
            strCriterio_Tipo_Uso_Veiculo = "`id_tipo_uso_veiculo` IN(" & strId_Tipo_Uso_Veiculo & ")"
        End If

        Return strCriterio_Tipo_Uso_Veiculo
    End Function
End Module
