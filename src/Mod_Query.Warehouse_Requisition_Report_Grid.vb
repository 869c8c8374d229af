' Looks up warehouse data in the database named by Clas_Main.Integracao.BD_Almox and pushes it
' into Windows Forms controls. Set_Dmv_Requisicao_Almoxarifado finds one stock-out record by id,
' by service-order sequence or by protocol pair, and writes its fields into text boxes found by
' name through Clas_Objetos. Set_Dmv_Laudo_Det_Almoxarifado_Dwg appends one grid row per report
' detail line and, for conductors, converts between metres and kilograms using a factor read from
' the conductor segment table. That method relies on Format_Numeric_In_List to turn a
' caller-supplied criterion into a numeric IN list. Both methods report errors in a message box,
' preferring the last ADODB connection error over the exception text.
Imports Falcon_Sup
Imports ADODB
Imports System.Windows.Forms

Partial Public Module Mod_Query

#Region "Dicionário de Dados - Saída_Almoxarifado"

    ''' <summary>
    ''' Returns False when the query finds no row or an exception is raised. If no usable key is
    ''' passed (Id_Out and Sequence_Os both zero or less, and the protocol pair not both positive),
    ''' nothing is queried or written and the result stays True.
    ''' </summary>
    Public Function Set_Dmv_Requisicao_Almoxarifado(ByVal Form_Owner As System.Windows.Forms.Form, ByVal Id_Out As Double, ByVal Sequence_Os As Long, ByVal Protocol As Double, ByVal Sub_Protocol As Long, Optional ByVal Other As Boolean = False, Optional ByVal Table_Name As String = "") As Boolean
        Set_Dmv_Requisicao_Almoxarifado = True

        Dim Rst As New ADODB.Recordset
        Dim Id_Out_Almox As Double = 0
        Dim Data_Out_Requisicao_Almox As Date = Nothing
        Dim Data_Out_Almox As Date = Nothing
        Dim Id_Ordem_Out_Almox As Double = Nothing
        Dim Ordem_Out_Almox As String = String.Empty
        Dim SubOrdem_Out_Almox As String = String.Empty
        Dim Tipo_Ordem_Out_Almox As String = String.Empty
        Dim Id_Vida_Out_Almox As Double = Nothing
        Dim Description As String = String.Empty
        Dim Beneficiado As String = String.Empty
        Dim Sql As String = String.Empty

        Try
            ' The query runs when Id_Out or Sequence_Os is positive, or when both Protocol and
            ' Sub_Protocol are positive.
            If Not ((Id_Out <= 0) And (Sequence_Os <= 0)) Or ((Protocol > 0) And (Sub_Protocol > 0)) Then
                Sql = "SELECT `t1`.`id`, `t1`.`data_requisicao`, `t1`.`data_saida`, `t1`.`id_ordem`, `t1`.`ordem`, `t1`.`subordem`, `t1`.`tipo_ordem`, `t2`.`id_vida`, `t1`.`descricao`, `t1`.`beneficiado` " & vbNewLine &
                      "FROM `" & Clas_Main.Integracao.BD_Almox.Replace("`", "") & "`.`saida` `t1` " & vbNewLine &
                      "LEFT JOIN `" & Clas_Main.Integracao.BD_Almox.Replace("`", "") & "`.`ordem` `t2` ON(`t2`.`id` = `t1`.`id_ordem`) " & vbNewLine &
                      "WHERE `t1`.`data_cancelamento` IS NULL AND "
                ' Branches are tried in order, so an id lookup wins over sequence and protocol.
                ' Other = True turns the id from a search key into an exclusion used by the
                ' sequence branch.
                If (Id_Out > 0) And (Other = False) Then
                    Sql &= "`t1`.`id` = " & Id_Out
                ElseIf Sequence_Os > 0 Then
                    ' Matches the sequence either in its own column or anywhere inside the
                    ' description text. With Sequence_Os = 512, Id_Out = 30 and Other = True, this
                    ' appends "(`t1`.`sequencia_os` = 512 OR `t1`.`descricao` LIKE '%512%') AND
                    ' `t1`.`id` <> 30".
                    Sql &= "(`t1`.`sequencia_os` = " & Sequence_Os & " OR `t1`.`descricao` LIKE '%" & Sequence_Os & "%')" & IIf((Id_Out > 0) And (Other = True), " AND `t1`.`id` <> " & Id_Out, "")
                ElseIf (Protocol > 0) And (Sub_Protocol > 0) Then
                    Sql &= "`t1`.`protocolo` = " & Protocol & " AND `t1`.`sub_protocolo` = " & Sub_Protocol
                Else
                    ' Reached, for example, when Id_Out > 0 with Other = True but no sequence or
                    ' protocol pair is given. The condition keeps the SQL valid and returns no
                    ' rows, so the function returns False.
                    Sql &= "1 = 0"
                End If
                If Clas_MySQL.Query_Consult(Sql, Rst, True, True) Then
                    With Rst
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then 'Se estiver aberto
                            ' Only the current (first) record is read even if several rows match;
                            ' the query has no ORDER BY, so which row that is depends on the
                            ' database.
                            If .RecordCount > 0 Then
                                Id_Out_Almox = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                Description = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)
                                Beneficiado = IIf(IsDBNull(.Fields("beneficiado").Value), "", .Fields("beneficiado").Value)
                                ' Null dates become a 1900-01-01 sentinel, which the checks
                                ' further down treat as "no date" and skip.
                                Data_Out_Requisicao_Almox = IIf(IsDBNull(.Fields("data_requisicao").Value), "1900-01-01", .Fields("data_requisicao").Value)
                                Data_Out_Almox = IIf(IsDBNull(.Fields("data_saida").Value), "1900-01-01", .Fields("data_saida").Value)
                                Id_Ordem_Out_Almox = IIf(IsDBNull(.Fields("id_ordem").Value), 0, .Fields("id_ordem").Value)
                                Ordem_Out_Almox = IIf(IsDBNull(.Fields("ordem").Value), "", .Fields("ordem").Value)
                                SubOrdem_Out_Almox = IIf(IsDBNull(.Fields("subordem").Value), "", .Fields("subordem").Value)
                                Tipo_Ordem_Out_Almox = IIf(IsDBNull(.Fields("tipo_ordem").Value), "", .Fields("tipo_ordem").Value)
                                ' id_vida comes from the LEFT JOIN, so it is null, and here 0,
                                ' when the stock-out has no matching order row.
                                Id_Vida_Out_Almox = IIf(IsDBNull(.Fields("id_vida").Value), 0, .Fields("id_vida").Value)
                            Else
                                Set_Dmv_Requisicao_Almoxarifado = False
                            End If
                            .Close()
                        End If
                    End With
                End If

                If Id_Out_Almox > 0 Then
                    ' Control names are built as "Txt_" plus an optional table prefix, e.g.
                    ' Table_Name "Os" gives "Txt_Os_Id_Saida_Almox", while an empty Table_Name
                    ' gives "Txt_Id_Saida_Almox". Every write below uses the same pattern, and
                    ' empty or zero values leave their control untouched.
                    Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Id_Saida_Almox", Id_Out_Almox)
                End If

                If (Description.Trim.Length > 0) Or (Beneficiado.Trim.Length > 0) Then
                    ' Joins beneficiary and description and cuts the result to 255 characters.
                    ' With only a description "Cabos", the text is " - Cabos".
                    Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Ds_Saida_Almox", Left(Beneficiado & " - " & Description, 255))
                End If

                ' Dates at or before the 1900 sentinel are not written; others are shown as
                ' day/month/year, e.g. "05/03/2024".
                If IsDate(Data_Out_Requisicao_Almox) Then If Data_Out_Requisicao_Almox.Date > "01/01/1900" Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Data_Requisicao_Almox", Format(Data_Out_Requisicao_Almox, "dd/MM/yyyy"))
                If IsDate(Data_Out_Almox) Then If Data_Out_Almox.Date > "01/01/1900" Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Data_Saida_Almox", Format(Data_Out_Almox, "dd/MM/yyyy"))

                If Ordem_Out_Almox.Trim.Length > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Ordem_Saida_Almox", Ordem_Out_Almox)
                If SubOrdem_Out_Almox.Trim.Length > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Sub_Ordem_Saida_Almox", SubOrdem_Out_Almox)

                If Tipo_Ordem_Out_Almox.Trim.Length > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Tipo_Ordem_Saida_Almox", Tipo_Ordem_Out_Almox)
                ' The joined id_vida value goes into the control suffixed Id_Ordem_Saida_Almox,
                ' not the id_ordem column read above.
                If Id_Vida_Out_Almox > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_" & IIf(Table_Name.Trim.Length > 0, Table_Name & "_", "") & "Id_Ordem_Saida_Almox", Id_Vida_Out_Almox)

            End If
        Catch ex As Exception
            ' Prefers the most recent ADODB provider error, which carries the database message,
            ' and falls back to the .NET exception text.
            If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Clas_MySQL.Adodb_Connection.Errors(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Set_Dmv_Requisicao_Almoxarifado = False
        Finally
            ' Only drops the local reference; the recordset is closed earlier on the success path.
            Rst = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends rows to the grid; it never clears existing rows. The grid must already have columns
    ''' with every name used below. When Conductor is False, the conversion factor is never looked
    ''' up and the length and weight cells are left unset.
    ''' </summary>
    Public Sub Set_Dmv_Laudo_Det_Almoxarifado_Dwg(ByRef DataGridView_Owner As System.Windows.Forms.DataGridView, ByVal Id_Report As Double, ByVal Ds_Report As String, ByVal Criterion As String, Optional ByVal Conductor As Boolean = True, Optional ByVal Id_Prj As Double = Nothing, Optional ByVal Sg_Prj As String = "", Optional ByVal Ds_Prj As String = "")
        Dim Rst As New ADODB.Recordset
        Dim Id_Material_Origem As Double = Nothing
        Dim Descr_Material_Origem As String = String.Empty
        Dim Unidade_Origem As String = String.Empty
        Dim Quantidade_Origem As Double = Nothing
        Dim Almox_Origem As String = String.Empty

        Dim Destino As String = String.Empty
        Dim Unidade_Destino As String = String.Empty
        Dim Quantidade_Destino As Double = Nothing
        Dim Almox_Destino As String = String.Empty

        Dim Vl_Fator_Conversao_Fase As Double = Nothing
        Dim Vl_Fator_Conversao_Neutro As Double = Nothing

        Dim Vl_Total_Comprimento As Double = Nothing
        Dim Vl_Total_Kg As Double = Nothing

        Dim Sql As String = String.Empty

        Try


            If Id_Report > 0 Then
                Sql = "SELECT `id_material_origem`, `descr_material_origem`, `unidade_origem`, `quantidade_origem`, `almox_origem`, `destino`, `unidade_destino`, `quantidade_destino`, `almox_destino` " & vbNewLine &
                      "FROM `" & Clas_Main.Integracao.BD_Almox.Replace("`", "") & "`.`laudo_det` " & vbNewLine &
                      "WHERE `id` = " & Id_Report & " AND `id_material_origem` IN(" & Format_Numeric_In_List(Criterion) & ") ORDER BY `id_material_origem` ASC "
                If Clas_MySQL.Query_Consult(Sql, Rst, True, True) Then
                    With Rst
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then 'Se estiver aberto
                            If .RecordCount > 0 Then
                                Do While .EOF = False
                                    ' Id_Material_Origem starts at 0, so the first row triggers a
                                    ' lookup unless its material id is also 0. Later rows of the
                                    ' same material reuse the factor already held.
                                    If IIf(IsDBNull(.Fields("id_material_origem").Value), 0, .Fields("id_material_origem").Value) <> Id_Material_Origem Then
                                        Id_Material_Origem = IIf(IsDBNull(.Fields("id_material_origem").Value), 0, .Fields("id_material_origem").Value)
                                        If Conductor Then
                                            Vl_Fator_Conversao_Fase = Mod_Hand.Get_Value_Field_Table("vl_fator_conversao_fase", Clas_Objetos.CO_Table_Segmento_Condutor, "`id_material_almox_fase` = " & Id_Material_Origem, 0, Clas_Main.Integracao.BD_Falcon, False, False)
                                            ' A material can be listed as the phase or the neutral
                                            ' conductor of a segment. When the phase lookup gives
                                            ' 0, the neutral factor for the same material id is
                                            ' tried instead.
                                            If Vl_Fator_Conversao_Fase = 0 Then Vl_Fator_Conversao_Fase = Mod_Hand.Get_Value_Field_Table("vl_fator_conversao_neutro", Clas_Objetos.CO_Table_Segmento_Condutor, "`id_material_almox_neutro` = " & Id_Material_Origem, 0, Clas_Main.Integracao.BD_Falcon, False, False)
                                        End If
                                    End If
                                    Id_Material_Origem = IIf(IsDBNull(.Fields("id_material_origem").Value), 0, .Fields("id_material_origem").Value)
                                    Descr_Material_Origem = IIf(IsDBNull(.Fields("descr_material_origem").Value), "", .Fields("descr_material_origem").Value)
                                    Unidade_Origem = IIf(IsDBNull(.Fields("unidade_origem").Value), "", .Fields("unidade_origem").Value)
                                    Quantidade_Origem = IIf(IsDBNull(.Fields("quantidade_origem").Value), 0, .Fields("quantidade_origem").Value)
                                    Almox_Origem = IIf(IsDBNull(.Fields("almox_origem").Value), "", .Fields("almox_origem").Value)

                                    Unidade_Destino = IIf(IsDBNull(.Fields("unidade_destino").Value), "", .Fields("unidade_destino").Value)
                                    Quantidade_Destino = IIf(IsDBNull(.Fields("quantidade_destino").Value), 0, .Fields("quantidade_destino").Value)
                                    Destino = IIf(IsDBNull(.Fields("destino").Value), "", .Fields("destino").Value)
                                    Almox_Destino = IIf(IsDBNull(.Fields("almox_destino").Value), "", .Fields("almox_destino").Value)

                                    With DataGridView_Owner
                                        ' Adds a row whose first cell is "0"; the cells below then
                                        ' fill the row by column name.
                                        .Rows.Add(New String() {0})
                                        ' The row just added sits directly above the grid's
                                        ' new-row placeholder, hence NewRowIndex - 1. This relies
                                        ' on the grid showing that placeholder row.
                                        .Rows(.NewRowIndex - 1).Cells("id").Value = 0
                                        .Rows(.NewRowIndex - 1).Cells("id_parent").Value = 0
                                        .Rows(.NewRowIndex - 1).Cells("id_prj").Value = Id_Prj
                                        .Rows(.NewRowIndex - 1).Cells("sg_prj").Value = Sg_Prj
                                        .Rows(.NewRowIndex - 1).Cells("ds_prj").Value = Ds_Prj
                                        .Rows(.NewRowIndex - 1).Cells("id_laudo_almox").Value = Id_Report
                                        .Rows(.NewRowIndex - 1).Cells("ds_laudo_almox").Value = Ds_Report
                                        .Rows(.NewRowIndex - 1).Cells("id_material_origem").Value = Id_Material_Origem
                                        .Rows(.NewRowIndex - 1).Cells("descr_material_origem").Value = Descr_Material_Origem
                                        .Rows(.NewRowIndex - 1).Cells("unidade_origem").Value = Unidade_Origem
                                        .Rows(.NewRowIndex - 1).Cells("quantidade_origem").Value = Quantidade_Origem
                                        .Rows(.NewRowIndex - 1).Cells("almox_origem").Value = Almox_Origem
                                        .Rows(.NewRowIndex - 1).Cells("destino").Value = Destino
                                        .Rows(.NewRowIndex - 1).Cells("unidade_destino").Value = Unidade_Destino
                                        .Rows(.NewRowIndex - 1).Cells("quantidade_destino").Value = Quantidade_Destino
                                        .Rows(.NewRowIndex - 1).Cells("almox_destino").Value = Almox_Destino

                                        If Conductor Then
                                            .Rows(.NewRowIndex - 1).Cells("vl_fator_conversao").Value = Vl_Fator_Conversao_Fase
                                            ' For metres, the destination quantity replaces the
                                            ' origin only when both units match and the
                                            ' destination is positive. Example: origin 100 MT,
                                            ' destination 80 MT, factor 0.5 gives length 80 and
                                            ' weight 80 × 0.5 = 40 kg.
                                            If Unidade_Origem = "MT" Then
                                                Dim Quantidade As Double = 0
                                                If Unidade_Destino = Unidade_Origem Then
                                                    Quantidade = IIf(Quantidade_Destino > 0, Quantidade_Destino, Quantidade_Origem)
                                                Else
                                                    Quantidade = Quantidade_Origem
                                                End If
                                                Vl_Total_Comprimento = Quantidade
                                                Vl_Total_Kg = Quantidade * Vl_Fator_Conversao_Fase
                                            ElseIf Unidade_Origem = "KG" Then
                                                Dim Quantidade As Double = 0
                                                If Unidade_Destino = Unidade_Origem Then
                                                    Quantidade = IIf(Quantidade_Destino > 0, Quantidade_Destino, Quantidade_Origem)
                                                Else
                                                    Quantidade = Quantidade_Origem
                                                End If
                                                Vl_Total_Kg = Quantidade
                                                Vl_Total_Comprimento = If(Vl_Fator_Conversao_Fase <> 0, Quantidade / Vl_Fator_Conversao_Fase, 0)
                                            Else
                                                Vl_Total_Kg = 0
                                                Vl_Total_Comprimento = 0
                                            End If

                                            .Rows(.NewRowIndex - 1).Cells("vl_total_comprimento").Value = Vl_Total_Comprimento
                                            .Rows(.NewRowIndex - 1).Cells("vl_total_kg").Value = Vl_Total_Kg
                                        End If
                                    End With

                                    .MoveNext()
                                Loop

                                With DataGridView_Owner
                                    ' Sizing is applied once, after all rows are in, so columns
                                    ' fit the loaded content.
                                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                                    .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
                                End With
                            Else
                                ' Shown when the report id has no detail lines for any of the
                                ' listed materials, including when no part of Criterion was
                                ' numeric.
                                MessageBox.Show("Inválido: O laudo não existe ou não possui o código do material a retirar!", Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                            .Close()
                        End If
                    End With
                End If
            End If

        Catch ex As Exception
            If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Clas_MySQL.Adodb_Connection.Errors(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Finally
            Rst = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns a comma-separated list of numbers for use inside IN(...). Each comma-separated part
    ''' is trimmed of spaces and single quotes, parsed with invariant culture and written back in
    ''' round-trip form. Parts that do not parse are dropped. Example: "'12', 7.5 ,abc" becomes
    ''' "12,7.5".
    ''' </summary>
    Private Function Format_Numeric_In_List(ByVal Criterion As String) As String
        Dim Items As New System.Collections.Generic.List(Of String)
        If Criterion IsNot Nothing Then
            For Each Part As String In Criterion.Split(","c)
                Dim Item As String = Part.Trim().Trim("'"c).Trim()
                Dim Value As Double
                If Double.TryParse(Item, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, Value) Then
                    Items.Add(Value.ToString("R", System.Globalization.CultureInfo.InvariantCulture))
                End If
            Next
        End If
        ' A Nothing or fully non-numeric criterion yields "NULL", so IN(NULL) matches no row
        ' instead of leaving the SQL malformed.
        If Items.Count = 0 Then Return "NULL"
        Return String.Join(",", Items)
    End Function

#End Region

End Module
