' Loads one warehouse report row from the `laudo` table in the warehouse database and copies its
' fields into text boxes on the calling form. The query looks the report up either by its id or by
' a service order number. It runs through Query_Consult, and the first returned row is read into
' local variables. Each non-empty value is then written to a control whose name is built from a
' fixed prefix, an optional table name and an optional alias. The function returns False when no
' row is found or an error occurs. It returns True when neither id nor order number is positive.
Imports Falcon_Dic.Clas_Objetos
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_AutoCad
Imports Falcon_Sup.Clas_MySQL
Imports System.Runtime.InteropServices
Imports GemBox.Spreadsheet
Imports ADODB
Imports System.Windows.Forms

Partial Public Module Mod_Query


    ''' <summary>
    ''' Define os dados do laudo de almoxarifado
    ''' </summary>
    ''' <param name="Form_Owner">Formulário chamada</param>
    ''' <param name="Id_Report">Identificador sequencial do laudo</param>
    ''' <param name="Sequence_Os">Número sequencial da ordem de serviço</param>
    Public Function Set_Dmv_Laudo_Almoxarifado(ByVal Form_Owner As Form, ByVal Id_Report As Double, ByVal Sequence_Os As Long, Optional ByVal Other As Boolean = False, Optional ByVal Alias_Value As String = "", Optional ByVal Table_Name As String = "") As Boolean
        'Inicia a variável de retorno
        Dim Exec_Function As Boolean = True

        'Variáveis auxiliares
        Dim Get_Id As Double = 0
        ' Both dates start as Nothing (01/01/0001). When no row is read they stay below the 1900
        ' cutoff checked later, so no date box is written.
        Dim Get_Dt_Laudo As Date = Nothing
        Dim Get_Dt_Apontamento As Date = Nothing
        Dim Get_Id_Ordem As Double = 0
        Dim Get_Ordem As String = String.Empty
        Dim Get_SubOrdem As String = String.Empty
        Dim Get_Tipo As String = String.Empty
        Dim Get_Desc_Laudo As String = String.Empty
        Dim Get_Obs_Laudo As String = String.Empty
        Dim Sql As String = String.Empty
        Dim rs As New ADODB.Recordset
        Try
            'Verifica se os parâmetros obrigatórios foram informados
            If Id_Report > 0 Or Sequence_Os > 0 Then
                'Define o comando de consulta SQL
                Sql = "SELECT " &
                      "`t1`.`id`, " &
                      "`t1`.`data`, " &
                      "`t1`.`data_apontamento`, " &
                      "`t1`.`id_ordem_vida`, " &
                      "`t1`.`ordem`, " &
                      "`t1`.`subordem`, " &
                      "`t1`.`tipo`, " &
                      "`t1`.`descricao`, " &
                      "`t1`.`observacao` " & vbCrLf &
                      "FROM `" & Falcon_Sup.Clas_Main.Integracao.BD_Almox.Replace("`", "") & "`.`laudo` `t1` " & vbCrLf &
                      "WHERE "
                ' With Other set, the report id is not looked up directly. It is used further down
                ' only to exclude that report from the order-number search.
                If Id_Report > 0 And Not Other Then
                    Sql &= "`t1`.`id` = " & Id_Report
                ElseIf Sequence_Os > 0 Then
                    ' Matches on the order column or on the number appearing anywhere in the
                    ' description text. Example: Id_Report 15, Sequence_Os 1200, Other True gives
                    ' "(`t1`.`id_os` = 1200 OR `t1`.`descricao` LIKE '%1200%') AND `t1`.`id` <>
                    ' 15".
                    Sql &= "(`t1`.`id_os` = " & Sequence_Os & " OR `t1`.`descricao` LIKE '%" & Sequence_Os & "%')" & IIf(Id_Report > 0 And Other, " AND `t1`.`id` <> " & Id_Report, "")
                Else
                    ' Reached when Other is True and Sequence_Os is 0. It keeps the WHERE clause
                    ' valid while returning no rows.
                    Sql &= "1 = 0"
                End If

                'Executa o comando SQL
                If Query_Consult(Sql, rs, True, True) Then
                    ' Fields are read only from an open recordset. It is closed afterwards whether
                    ' or not rows came back.
                    With rs
                        If .State = ObjectStateEnum.adStateOpen Then
                            ' Only the current row is read. With several matches and no ORDER BY,
                            ' which row is used depends on the database's return order.
                            If .RecordCount > 0 Then
                                'Carrega as informações retornadas
                                Get_Id = IIf(IsDBNull(!id.Value), 0, !id.Value)
                                Get_Desc_Laudo = IIf(IsDBNull(!descricao.Value), "", !descricao.Value)
                                Get_Obs_Laudo = IIf(IsDBNull(!observacao.Value), "", !observacao.Value)
                                ' A null date becomes the 1900-01-01 sentinel when converted to
                                ' Date. The later "> 01/01/1900" check then skips it.
                                Get_Dt_Laudo = IIf(IsDBNull(!data.Value), "1900-01-01", !data.Value)
                                Get_Dt_Apontamento = IIf(IsDBNull(!data_apontamento.Value), "1900-01-01", !data_apontamento.Value)
                                Get_Id_Ordem = IIf(IsDBNull(!id_ordem_vida.Value), 0, !id_ordem_vida.Value)
                                Get_Ordem = IIf(IsDBNull(!ordem.Value), "", !ordem.Value)
                                Get_SubOrdem = IIf(IsDBNull(!subordem.Value), "", !subordem.Value)
                                Get_Tipo = IIf(IsDBNull(!tipo.Value), "", !tipo.Value)
                            Else
                                'Define o valor padrão de retorno
                                Exec_Function = False
                            End If

                            'Fecha o recordset
                            .Close()
                        End If
                    End With
                End If

                'Define o identificador do laudo
                If Get_Id > 0 Then
                    ' Example control name: Table_Name "Pedido" and Alias_Value "2" give
                    ' "Txt_Pedido_Id_Laudo_Almox_2". With both empty the name is
                    ' "Txt_Id_Laudo_Almox". Every field below follows this pattern.
                    Set_Value_Field_Id(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Id_Laudo_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Get_Id)
                End If

                'Define o texto descritivo do laudo
                If Get_Desc_Laudo.Trim.Length > 0 Or Get_Obs_Laudo.Trim.Length > 0 Then
                    ' Description and observation are joined with one space, cut to 255
                    ' characters, then trimmed. An empty description therefore leaves just the
                    ' observation.
                    Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Ds_Laudo_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Microsoft.VisualBasic.Left(Get_Desc_Laudo & " " & Get_Obs_Laudo, 255).Trim)
                End If

                'Define a data do laudo
                If IsDate(Get_Dt_Laudo) Then
                    ' "01/01/1900" reads the same as day/month or month/day, so the comparison
                    ' does not depend on culture order. The box receives the date as dd/MM/yyyy.
                    If Get_Dt_Laudo.Date > "01/01/1900" Then Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Data_Laudo_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Get_Dt_Laudo, "dd/MM/yyyy"))
                End If

                'Define a data de apontamento do laudo
                If IsDate(Get_Dt_Apontamento) Then
                    If Get_Dt_Apontamento.Date > "01/01/1900" Then Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Data_Apontamento_Laudo_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Get_Dt_Apontamento, "dd/MM/yyyy"))
                End If

                'Define o número da ordem
                If Get_Ordem.Trim.Length > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Ordem_Laudo_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Get_Ordem)
                'Define o número da subordem
                If Get_SubOrdem.Trim.Length > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Sub_Ordem_Laudo_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Get_SubOrdem)
                'Define a descrição do tipo da ordem
                If Get_Tipo.Trim.Length > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Tipo_Ordem_Laudo_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Get_Tipo)
                'Define o identificador da ordem
                If Get_Id_Ordem > 0 Then Set_Value_Field_Id(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Id_Ordem_Laudo_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Get_Id_Ordem)
            End If

            'Define o valor da função
            Return Exec_Function
        Catch ex As Exception
            'Exibe a mensagem de erro
            With Adodb_Connection
                ' When the ADODB connection holds provider errors, the last entry's description is
                ' shown instead of the .NET exception text.
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            ' Callers receive the same False for an exception as for a report that was not found.
            Return False
        End Try
    End Function


End Module
