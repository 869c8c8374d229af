' Checks that the materials tied to an equipment record, a phase code and a neutral code, appear
' in a warehouse report with a quantity equal to the total length, and builds a descriptive text
' for the equipment's movement. Two overloads of the validator use the same branching: one reads
' the report rows from a DataGridView, the other queries laudo_det by report id, and both record
' problems through Set_Message. Each problem is appended to the module-level Message_Report, which
' nothing here clears, so a caller resets it before validating and reads it afterwards.
' Get_Text_Conductor_Technical_Report joins the equipment row, an optional _dmv movement row and
' lookup descriptions into one sentence.
Imports ADODB
Imports Falcon_Sup

Public Module Mod_Warehouse_Report

#Region "Declaration Variables"

    ''' <summary>
    ''' Backing store for Message_Report; as a module field it is shared by every caller in the
    ''' process and keeps its text between validation runs until it is set again.
    ''' </summary>
    Private _str_message As String = String.Empty

#End Region

#Region "Declaration Methods"

    ''' <summary>
    ''' Grid-based validator. It does nothing when Id is not positive and reports a missing report
    ''' when the grid has no rows. It reports a missing material relation when neither code is
    ''' positive, and otherwise checks that each set code is present, comparing quantities with
    ''' Vl_Total_Length only if that passed.
    ''' </summary>
    Public Sub Valid_Warehouse_Conductor_Report(Table_Name As String, Id As Double, Id_Material_Phase As Double, Id_Material_Neutral As Double, Vl_Total_Length As Double, ByRef DataGridView_Owner As DataGridView)

        Dim dbl_Qty_Mtrl As Double = 0
        ' Holds the outcome of the presence check and decides whether any quantity comparison runs
        ' at all.
        Dim bln_IsValid_Mtrl As Boolean = False
        ' Turns the table's comment into the name used in messages: "_dmv" is dropped from the
        ' table name, then "Cadastro de " is removed from the comment and the rest lowercased, so
        ' a comment "Cadastro de Postes" becomes "postes".
        Dim str_Local As String = Get_Table_Comment(Table_Name.Replace("_dmv", ""), Clas_Main.Integracao.BD_Falcon).Replace("Cadastro de ", "").ToLower()

        'Valido o equipamento
        If Id > 0 Then
            '-- Valido o laudo
            If DataGridView_Owner.RowCount > 0 Then
                '-- Verificar se informado o código do material fase e/ou neutro
                If Id_Material_Phase > 0 OrElse Id_Material_Neutral > 0 Then
                    ' The outer test guarantees at least one positive code, so equal codes here
                    ' mean both are set to the same material, and one lookup covers phase and
                    ' neutral with a combined message.
                    If Id_Material_Phase = Id_Material_Neutral Then
                        '-- Válido existe o cógigo do material no laudo
                        bln_IsValid_Mtrl = IsValid_Id_Material_Report(Id_Material_Phase, DataGridView_Owner)
                        ' A failed lookup only adds a message; the run continues, and the quantity
                        ' pass is skipped because the flag stays False.
                        If Not bln_IsValid_Mtrl Then Call Set_Message(Message_Code_Phase_Neutral(str_Local))

                    Else
                        ' Only the phase code is set; the neutral is exactly zero.
                        If Id_Material_Phase > 0 AndAlso Id_Material_Neutral = 0 Then
                            '-- Válido existe o cógigo do material no laudo
                            bln_IsValid_Mtrl = IsValid_Id_Material_Report(Id_Material_Phase, DataGridView_Owner)
                            If Not bln_IsValid_Mtrl Then Call Set_Message(Message_Code_Phase(str_Local))

                        ElseIf Id_Material_Neutral > 0 AndAlso Id_Material_Phase = 0 Then
                            '-- Válido existe o cógigo do material no laudo
                            bln_IsValid_Mtrl = IsValid_Id_Material_Report(Id_Material_Neutral, DataGridView_Owner)
                            If Not bln_IsValid_Mtrl Then Call Set_Message(Message_Code_Neutral(str_Local))

                        Else
                            ' Reached when the codes differ and neither is exactly zero; each
                            ' positive code is looked up on its own and gets its own message when
                            ' absent.
                            If Id_Material_Phase > 0 Then
                                '-- Válido existe o cógigo do material no laudo
                                bln_IsValid_Mtrl = IsValid_Id_Material_Report(Id_Material_Phase, DataGridView_Owner)
                                If Not bln_IsValid_Mtrl Then Call Set_Message(Message_Code_Phase(str_Local))

                            End If
                            If Id_Material_Neutral > 0 Then
                                '-- Válido existe o cógigo do material no laudo
                                If Not IsValid_Id_Material_Report(Id_Material_Neutral, DataGridView_Owner) Then Call Set_Message(Message_Code_Neutral(str_Local)) Else bln_IsValid_Mtrl = True

                            End If
                        End If
                    End If

                    ' In the branch where phase and neutral differ and both are set, this flag
                    ' is True when either code was found. A code that was not found gives a
                    ' quantity of 0, so its comparison is skipped.
                    If bln_IsValid_Mtrl Then
                        ' Repeats the same split of cases as the presence check, so each quantity
                        ' message names phase, neutral or both.
                        If Id_Material_Phase = Id_Material_Neutral Then
                            '-- Pego a quantidade do material no laudo
                            dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Material_Phase, DataGridView_Owner)
                            ' The comparison is exact Double equality. With a length of 120.5, a
                            ' report quantity of 120 adds the message, while a quantity of 0 adds
                            ' nothing.
                            If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Phase_Neutral(str_Local))
                        Else
                            If Id_Material_Phase > 0 AndAlso Id_Material_Neutral = 0 Then
                                '-- Pego a quantidade do material no laudo
                                dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Material_Phase, DataGridView_Owner)
                                If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Phase(str_Local))

                            ElseIf Id_Material_Neutral > 0 AndAlso Id_Material_Phase = 0 Then
                                '-- Pego a quantidade do material no laudo
                                dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Material_Neutral, DataGridView_Owner)
                                If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Neutral(str_Local))

                            Else
                                If Id_Material_Phase > 0 Then
                                    '-- Pego a quantidade do material no laudo
                                    dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Material_Phase, DataGridView_Owner)
                                    If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Phase(str_Local))

                                End If
                                ' dbl_Qty_Mtrl is reused, so the neutral quantity overwrites the
                                ' phase value read just above; each value is compared before it is
                                ' replaced.
                                If Id_Material_Neutral > 0 Then
                                    '-- Pego a quantidade do material no laudo
                                    dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Material_Neutral, DataGridView_Owner)
                                    If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Neutral(str_Local))

                                End If
                            End If
                        End If
                    End If

                Else
                    ' Both codes are zero or negative, so the equipment has no warehouse material
                    ' to look for in the report.
                    Call Set_Message(Message_Code_Relation_Material(str_Local))

                End If

            Else
                '-- Não existe laudo
                Call Set_Message(Message_Not_Found_Material)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Database-based validator with the same branching as the grid overload. Id_Report takes the
    ''' place of the grid, so a non-positive report id gives the "report not informed" message.
    ''' Presence and quantity are read from laudo_det rows whose id equals Id_Report.
    ''' </summary>
    Public Sub Valid_Warehouse_Conductor_Report(Table_Name As String, Id As Double, Id_Report As Double, Id_Material_Phase As Double, Id_Material_Neutral As Double, Vl_Total_Length As Double)

        Dim dbl_Qty_Mtrl As Double = 0
        Dim bln_IsValid_Mtrl As Boolean = False
        Dim str_Local As String = Get_Table_Comment(Table_Name.Replace("_dmv", ""), Clas_Main.Integracao.BD_Falcon).Replace("Cadastro de ", "").ToLower()

        'Valido o equipamento
        If Id > 0 Then
            '-- Valido o laudo
            If Id_Report > 0 Then
                '-- Verificar se informado o código do material fase e/ou neutro
                If Id_Material_Phase > 0 OrElse Id_Material_Neutral > 0 Then
                    ' Same case split as the grid overload; here each presence check is a separate
                    ' query for one code.
                    If Id_Material_Phase = Id_Material_Neutral Then
                        '-- Válido existe o cógigo do material no laudo
                        bln_IsValid_Mtrl = IsValid_Id_Material_Report(Id_Report, Id_Material_Phase)
                        If Not bln_IsValid_Mtrl Then Call Set_Message(Message_Code_Phase_Neutral(str_Local))

                    Else
                        If Id_Material_Phase > 0 AndAlso Id_Material_Neutral = 0 Then
                            '-- Válido existe o cógigo do material no laudo
                            bln_IsValid_Mtrl = IsValid_Id_Material_Report(Id_Report, Id_Material_Phase)
                            If Not bln_IsValid_Mtrl Then Call Set_Message(Message_Code_Phase(str_Local))

                        ElseIf Id_Material_Neutral > 0 AndAlso Id_Material_Phase = 0 Then
                            '-- Válido existe o cógigo do material no laudo
                            bln_IsValid_Mtrl = IsValid_Id_Material_Report(Id_Report, Id_Material_Neutral)
                            If Not bln_IsValid_Mtrl Then Call Set_Message(Message_Code_Neutral(str_Local))

                        Else
                            If Id_Material_Phase > 0 Then
                                '-- Válido existe o cógigo do material no laudo
                                bln_IsValid_Mtrl = IsValid_Id_Material_Report(Id_Report, Id_Material_Phase)
                                If Not bln_IsValid_Mtrl Then Call Set_Message(Message_Code_Phase(str_Local))

                            End If
                            If Id_Material_Neutral > 0 Then
                                '-- Válido existe o cógigo do material no laudo
                                If Not IsValid_Id_Material_Report(Id_Report, Id_Material_Neutral) Then Call Set_Message(Message_Code_Neutral(str_Local)) Else bln_IsValid_Mtrl = True

                            End If
                        End If
                    End If

                    If bln_IsValid_Mtrl Then
                        If Id_Material_Phase = Id_Material_Neutral Then
                            '-- Pego a quantidade do material no laudo
                            dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Report, Id_Material_Phase)
                            ' Same exact comparison as in the grid overload: with Vl_Total_Length
                            ' 50, a quantidade_origem of 50.0 adds nothing, while 49.9 adds the
                            ' combined phase-and-neutral message.
                            If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Phase_Neutral(str_Local))

                        Else
                            If Id_Material_Phase > 0 AndAlso Id_Material_Neutral = 0 Then
                                '-- Pego a quantidade do material no laudo
                                dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Report, Id_Material_Phase)
                                If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Phase(str_Local))

                            ElseIf Id_Material_Neutral > 0 AndAlso Id_Material_Phase = 0 Then
                                '-- Pego a quantidade do material no laudo
                                dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Report, Id_Material_Neutral)
                                If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Neutral(str_Local))

                            Else
                                If Id_Material_Phase > 0 Then
                                    '-- Pego a quantidade do material no laudo
                                    dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Report, Id_Material_Phase)
                                    If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Phase(str_Local))

                                End If
                                If Id_Material_Neutral > 0 Then
                                    '-- Pego a quantidade do material no laudo
                                    dbl_Qty_Mtrl = Get_Quantity_Material_Report(Id_Report, Id_Material_Neutral)
                                    If dbl_Qty_Mtrl > 0 AndAlso Not dbl_Qty_Mtrl = Vl_Total_Length Then Call Set_Message(Message_Quantity_Neutral(str_Local))

                                End If
                            End If
                        End If
                    End If

                Else
                    Call Set_Message(Message_Code_Relation_Material(str_Local))

                End If

            Else
                '-- Não existe laudo
                Call Set_Message(Message_Not_Found_Material)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks the warehouse database whether laudo_det holds a row with this report id and material
    ''' code. The filter is built by concatenating the two numbers into SQL text, and the result is
    ''' whatever Mod_Hand.Valid_Registry_Table returns for it.
    ''' </summary>
    Public Function IsValid_Id_Material_Report(Id_Report As Double, Id_Material As Double) As Boolean

        Return Mod_Hand.Valid_Registry_Table("`id_material_origem`", "`laudo_det`", "`id` = " & Id_Report & " AND `id_material_origem` = " & Id_Material, Clas_Main.Integracao.BD_Almox)

    End Function

    ''' <summary>
    ''' Grid counterpart of the lookup above: scans rows in order and stops at the first whose
    ''' id_material_origem cell equals Id_Material.
    ''' </summary>
    Private Function IsValid_Id_Material_Report(Id_Material As Double, ByRef DataGridVIew_Owner As DataGridView) As Boolean

        IsValid_Id_Material_Report = False

        With DataGridVIew_Owner

            ' An empty grid counts as a match; the validator only calls this when the grid has
            ' rows, so this branch is not reached from there.
            If .Rows.Count > 0 Then
                For Each dgr As DataGridViewRow In .Rows
                    ' The cell value is compared late-bound with the Double argument, so an
                    ' integer cell holding 15 matches a code of 15.0.
                    If dgr.Cells("id_material_origem").Value = Id_Material Then
                        IsValid_Id_Material_Report = True
                        Exit For
                    End If
                Next

            Else
                IsValid_Id_Material_Report = True
            End If

        End With

    End Function

    ''' <summary>
    ''' Database check whether the report has a row for the phase or the neutral code whose
    ''' almox_destino is MS. Three letter-case spellings of MS are matched, and a zero code simply
    ''' adds 0 to the IN list.
    ''' </summary>
    Public Function IsValid_Disable_Material_Report(Id_Report As Double, Id_Material_Phase As Double, Id_Material_Neutral As Double) As Boolean

        Return Mod_Hand.Valid_Registry_Table("`id_material_origem`", "`laudo_det`", "`id` = " & Id_Report & " AND `id_material_origem` IN( " & Id_Material_Phase & "," & Id_Material_Neutral & ") AND `almox_destino` IN('MS','ms','Ms')", Clas_Main.Integracao.BD_Almox)

    End Function

    ''' <summary>
    ''' Grid version: True when a row carrying either code has destino "desativação" and
    ''' almox_destino "ms", both compared after lowercasing; an empty grid also returns True.
    ''' </summary>
    Public Function IsValid_Disable_Material_Report(Id_Material_Phase As Double, Id_Material_Neutral As Double, ByRef DataGridVIew_Owner As DataGridView) As Boolean

        IsValid_Disable_Material_Report = False

        With DataGridVIew_Owner

            If .Rows.Count > 0 Then
                For Each dgr As DataGridViewRow In .Rows
                    ' IsNewRow skips the empty editing row at the bottom of the grid.
                    If Not dgr.IsNewRow AndAlso (dgr.Cells("id_material_origem").Value = Id_Material_Phase OrElse _
                        dgr.Cells("id_material_origem").Value = Id_Material_Neutral) Then

                        If dgr.Cells("destino").Value.ToString.ToLower = "desativação" AndAlso _
                            dgr.Cells("almox_destino").Value.ToString.ToLower = "ms" Then

                            IsValid_Disable_Material_Report = True
                            Exit For

                        End If
                    End If
                Next

            Else
                IsValid_Disable_Material_Report = True
            End If

        End With

    End Function

    ''' <summary>
    ''' Reads quantidade_origem from the laudo_det row for this report and material in the warehouse
    ''' database. It passes 0 where the text lookups below pass an empty string.
    ''' </summary>
    Public Function Get_Quantity_Material_Report(Id_Report As Double, Id_Material As Double) As Double

        Return Mod_Hand.Get_Value_Field_Table("quantidade_origem", "`laudo_det`", "`id` = " & Id_Report & " AND `id_material_origem` = " & Id_Material, 0, Clas_Main.Integracao.BD_Almox, False, False)

    End Function

    ''' <summary>
    ''' Returns the quantity of the first row matching the code, converted with CDbl, or 0 when no
    ''' row matches or the grid is empty; being private, it is called only by the grid validator.
    ''' </summary>
    Private Function Get_Quantity_Material_Report(Id_Material As Double, ByRef DataGridVIew_Owner As DataGridView) As Double

        Get_Quantity_Material_Report = 0

        With DataGridVIew_Owner

            If .Rows.Count > 0 Then
                For Each dgr As DataGridViewRow In .Rows
                    If dgr.Cells("id_material_origem").Value = Id_Material Then
                        Get_Quantity_Material_Report = CDbl(dgr.Cells("quantidade_origem").Value)
                        Exit For
                    End If
                Next
            End If
        End With

    End Function

    ''' <summary>
    ''' Builds a Portuguese sentence describing an equipment movement, and returns an empty string
    ''' when Id_Type_Motive_Moviment is not positive or any step throws. The optional
    ''' order-of-service arguments are used as given unless Id_Dmv is positive, in which case the
    ''' _dmv row replaces them. Being ByVal, the caller's variables never change.
    ''' </summary>
    Public Function Get_Text_Conductor_Technical_Report(Table_Name As String,
                                                        Id As Double,
                                                        Id_Type_Motive_Moviment As Double,
                                                        Disable As Boolean,
                                                        Optional Id_Dmv As Double = 0,
                                                        Optional Dt_Retired As Date = Nothing,
                                                        Optional ByVal Sequence_Os As Double = 0,
                                                        Optional ByVal Protocol As Double = 0,
                                                        Optional ByVal Sub_Protocol As Integer = 0,
                                                        Optional ByVal Class_Comercial As String = Nothing,
                                                        Optional ByVal Ds_Pat As String = Nothing,
                                                        Optional ByVal Modelo_Ordem As String = Nothing,
                                                        Optional ByVal Cod_Ordem As String = Nothing,
                                                        Optional ByVal Sub_Ordem As String = Nothing) As String

        Dim rst_Recordset As New Recordset
        Dim str_Cmd_Sql As String = String.Empty
        Dim str_Text As String = String.Empty
        Dim str_Fld_Table_Name As String = String.Empty
        Dim str_Sigla As String = String.Empty
        Dim str_Desc As String = String.Empty
        Dim str_Region As String = String.Empty
        Dim dbl_Id_Mtrl_Phase As Double = 0
        Dim str_Mtrl_Phase As String = String.Empty
        Dim dbl_Id_Mtrl_Neutral As Double = 0
        Dim str_Mtrl_Neutral As String = String.Empty
        ' Starts at 2 but is always overwritten from the Disable flag and motive before it is
        ' read.
        Dim dbl_Id_Type_Eq_Moviment As Double = 2
        Dim str_Type_Eq_Moviment As String = String.Empty
        Dim str_Type_Motive_Moviment As String = String.Empty
        ' Nothing for a Date is 01/01/0001, so a missing installation date appears as "01/01/0001"
        ' in the text.
        Dim dt_Instalation As Date = Nothing
        ' Same derivation of the display name as in the validators.
        Dim str_Local As String = Get_Table_Comment(Table_Name.Replace("_dmv", ""), Clas_Main.Integracao.BD_Falcon).Replace("Cadastro de ", "").ToLower()

        Try

            If Id_Type_Motive_Moviment > 0 Then
                '-- Válido o equipamento
                '-- Valido o prefixo vw_
                str_Fld_Table_Name = "`vw_" & Table_Name.Replace("`", "").Replace("vw_", "") & "`"
                ' The name built above strips backticks and "vw_" and prepends "`vw_", so "tbl"
                ' and "`vw_tbl`" both become "`vw_tbl`"; when that view does not exist, the raw
                ' Table_Name is queried instead.
                If Not Mod_Structure_Table.Valid_Table_Exists(str_Fld_Table_Name, "") Then str_Fld_Table_Name = Table_Name

                ' The database name has its backticks removed and is re-quoted, and the table name
                ' is already quoted, giving a reference such as `db`.`vw_tbl`.
                str_Cmd_Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`." & str_Fld_Table_Name & " WHERE `id` = " & Id

                If Clas_MySQL.Query_Consult(str_Cmd_Sql, rst_Recordset, True, True) Then
                    With rst_Recordset
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            ' Only the current record is read. Each DBNull becomes Nothing, an
                            ' empty string or 0, so the text still builds from a row with gaps.
                            If .RecordCount > 0 Then
                                dt_Instalation = IIf(IsDBNull(.Fields("dt_instalacao").Value), Nothing, .Fields("dt_instalacao").Value)
                                str_Sigla = IIf(IsDBNull(.Fields("sigla").Value), "", .Fields("sigla").Value)
                                str_Desc = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)
                                str_Region = IIf(IsDBNull(.Fields("ds_regiao").Value), "", .Fields("ds_regiao").Value)
                                dbl_Id_Mtrl_Phase = IIf(IsDBNull(.Fields("id_material_almox_fase").Value), 0, .Fields("id_material_almox_fase").Value)
                                str_Mtrl_Phase = IIf(IsDBNull(.Fields("ds_material_almox_fase").Value), "", .Fields("ds_material_almox_fase").Value)
                                dbl_Id_Mtrl_Neutral = IIf(IsDBNull(.Fields("id_material_almox_neutro").Value), 0, .Fields("id_material_almox_neutro").Value)
                                str_Mtrl_Neutral = IIf(IsDBNull(.Fields("ds_material_almox_neutro").Value), "", .Fields("ds_material_almox_neutro").Value)
                            End If

                            ' Closing here lets the same Recordset object be reused for the _dmv
                            ' query below.
                            .Close()
                        End If
                    End With
                End If

                '-- Defini o tipo do movimento
                dbl_Id_Type_Eq_Moviment = IIf(If(Id_Type_Motive_Moviment = 6, True, Disable), Type_Eq_Moviment.Disable, Type_Eq_Moviment.Retired)

                ' In the line above, motive 6 forces the Disable movement type whatever the
                ' Disable flag says, and any other motive takes Disable when the flag is True and
                ' Retired otherwise. The chosen id and the motive id are then turned into
                ' descriptions, which are empty when no row matches.
                str_Type_Eq_Moviment = Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Tipo_Eq_Movimento, "`id` = " & dbl_Id_Type_Eq_Moviment, "", Clas_Main.Integracao.BD_Falcon, False, False)
                str_Type_Motive_Moviment = Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Tipo_Motivo_Movimento, "`id` = " & Id_Type_Motive_Moviment, "", Clas_Main.Integracao.BD_Falcon, False, False)

                '-- Busco a informação da ordem de serviço
                If Id_Dmv > 0 Then
                    ' The movement table is the base name without backticks or "vw_" plus "_dmv",
                    ' so "`vw_tbl`" reads from `tbl_dmv`, using the movement row id Id_Dmv.
                    str_Cmd_Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Table_Name.Replace("`", "").Replace("vw_", "") & "_dmv` WHERE `id` = " & Id_Dmv

                    If Clas_MySQL.Query_Consult(str_Cmd_Sql, rst_Recordset, True, True) Then
                        With rst_Recordset
                            ' DBNull values become Nothing, 0 or an empty string and overwrite the
                            ' optional arguments. The service text then comes from the os table in
                            ' the LinkCenter database, matched on the sequence just read. It is
                            ' formatted as class id, " - ", description, with '00.00' when the
                            ' class id is null.
                            If .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF Then
                                Dt_Retired = IIf(IsDBNull(.Fields("dt_movimento").Value), Nothing, .Fields("dt_movimento").Value)
                                Sequence_Os = IIf(IsDBNull(.Fields("id_seq_fatd").Value), 0, .Fields("id_seq_fatd").Value)
                                Protocol = IIf(IsDBNull(.Fields("id_os_fatd").Value), 0, .Fields("id_os_fatd").Value)
                                Sub_Protocol = IIf(IsDBNull(.Fields("id_sub_os_fatd").Value), 0, .Fields("id_sub_os_fatd").Value)
                                Ds_Pat = IIf(IsDBNull(.Fields("ds_pat").Value), "", .Fields("ds_pat").Value)
                                Modelo_Ordem = IIf(IsDBNull(.Fields("modelo").Value), "", .Fields("modelo").Value)
                                Cod_Ordem = IIf(IsDBNull(.Fields("ordem").Value), "", .Fields("ordem").Value)
                                Sub_Ordem = IIf(IsDBNull(.Fields("sub_ordem").Value), "", .Fields("sub_ordem").Value)

                                '-- Pego o serviço da ordem
                                Class_Comercial = Get_Value_Field_Table("CONCAT(IFNULL(`id_class_comercial`,'00.00'),' - ', IFNULL(`descr_class_comercial`,'')) `servico`",
                                                                        "`os`",
                                                                        "`sequencia_os` = " & Sequence_Os, "",
                                                                        Clas_Main.Integracao.BD_LinkCenter, False, False)
                            End If
                            ' Closes the Recordset once the query reported success, whether or not
                            ' a row was read.
                            .Close()
                        End With
                    End If
                End If

                '-- Compilo o texto do movimento para o SARR
                '-- Ocorre ao desativar, retirar, etc um elemento no ativo
                '-- O conductor com registro 111111111 / BBBB - corda de aluminio de 03, sendo a última movimentação de instalação em dd/MM/yyyy, no perímetro S1, vinculado ao código do almoxarifado da fase 11111 - nome do material, e o neutro 222222 - nome do material, foi desativado em dd/MM/yyyy pelo motivo (). Realizado pela ordem de serviço de número X, com protocolo (A - B), serviço solicitado C-D - servico. Registrado no patrimônio de referênccia (DS_patrimonio) com tipo ( modelo ) na ordem XXXXXXXXXX e sub-ordem YYYYYY.
                str_Text = "O " & str_Local & " com registro " & Id & " / " & str_Sigla & " - " & str_Desc & ", sendo a última movimentação de instalação em " & Format(dt_Instalation, "dd/MM/yyyy") & " no perímetro " & str_Region.ToLower & ", vinculado ao código do almoxarifado da fase " & dbl_Id_Mtrl_Phase & " - " & str_Mtrl_Phase & IIf(dbl_Id_Mtrl_Neutral > 0, " e o neutro " & dbl_Id_Mtrl_Neutral & " - " & str_Mtrl_Neutral, "") & ", foi " & str_Type_Eq_Moviment.ToLower & " em " & Format(Dt_Retired, "dd/MM/yyyy") & " pelo motivo ( " & str_Type_Motive_Moviment.ToLower & " ). " & "Realizado pela ordem de serviço de número " & Sequence_Os & ", com protocolo ( " & Protocol & " - " & Sub_Protocol & "), serviço solicitado " & Class_Comercial & ". " & "Registrado no patrimônio de referênccia (" & Ds_Pat & ") com tipo ( " & Modelo_Ordem & " ) na ordem " & Cod_Ordem & " e sub-ordem " & Sub_Ordem & "."
            End If

            ' The sentence assembled above always includes the phase code, even when it is 0, and
            ' adds the neutral part only when its code is positive. It lowercases region, movement
            ' type and motive; str_Text stays empty when the motive id is not positive.
            Get_Text_Conductor_Technical_Report = str_Text

        Catch ex As Exception
            ' Closes the Recordset if an exception left it open, whichever of the two queries was
            ' running.
            If rst_Recordset IsNot Nothing AndAlso rst_Recordset.State = ADODB.ObjectStateEnum.adStateOpen Then rst_Recordset.Close()
            Get_Text_Conductor_Technical_Report = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Appends one message, adding the separator only when Message_Report already has non-blank
    ''' text. Example: starting from an empty value, messages A then B give " - A" and then " - A; -
    ''' B".
    ''' </summary>
    Private Sub Set_Message(ByVal Message As String)

        Message_Report &= IIf(Message_Report.Trim.Length > 0, ";", "") & " - " & Message

    End Sub

#End Region

#Region "Declaration Properties"

    ''' <summary>
    ''' Accumulated result of validation; set it to an empty string to start a new run.
    ''' </summary>
    Public Property Message_Report() As String
        Get
            Return _str_message
        End Get
        Set(ByVal value As String)
            _str_message = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed text exposed for callers; nothing in this module reads it.
    ''' </summary>
    Public ReadOnly Property Message_Disable_Material_Report() As String
        Get
            Return "O material no laudo foi para desativação, você precisa marcar o campo desativa!"
        End Get
    End Property

    ''' <summary>
    ''' Each message builder takes the lowercased table description as Local, and each is used by
    ''' both validator overloads.
    ''' </summary>
    Private ReadOnly Property Message_Code_Phase_Neutral(ByVal Local As String) As String
        Get
            Return "O Código do material para os fios fase e neutro do " & Local & " não existe no laudo."
        End Get
    End Property

    Private ReadOnly Property Message_Code_Phase(ByVal Local As String) As String
        Get
            Return "O Código do material para fio fase do " & Local & " não existe no laudo."
        End Get
    End Property

    Private ReadOnly Property Message_Code_Neutral(ByVal Local As String) As String
        Get
            Return "O Código do material para fio neutro do " & Local & " não existe no laudo."
        End Get
    End Property

    Private ReadOnly Property Message_Quantity_Phase_Neutral(ByVal Local As String) As String
        Get
            Return "A Quantidade do material informado no laudo para os fios fase e neutro do " & Local & " está diferente do comprimento."
        End Get
    End Property

    Private ReadOnly Property Message_Quantity_Phase(ByVal Local As String) As String
        Get
            Return "A Quantidade do material informado no laudo para fio fase do " & Local & " está diferente do comprimento."
        End Get
    End Property

    Private ReadOnly Property Message_Quantity_Neutral(ByVal Local As String) As String
        Get
            Return "A Quantidade do material informado no laudo para fio neutro do " & Local & " está diferente do comprimento."
        End Get
    End Property

    Private ReadOnly Property Message_Code_Relation_Material(ByVal Local As String) As String
        Get
            Return "Não existe relacionamento do " & Local & " com o código do material no almoxarifado."
        End Get
    End Property

    ''' <summary>
    ''' Used when the grid is empty or Id_Report is not positive; unlike the others it takes no
    ''' Local name.
    ''' </summary>
    Private ReadOnly Property Message_Not_Found_Material() As String
        Get
            Return "Não foi informado o laudo do almoxarifado."
        End Get
    End Property

#End Region

End Module
