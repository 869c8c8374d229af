' Loads asset ("patrimony") detail rows and commercial service-order data from MySQL through ADODB
' and copies column values into controls on a form, found by name. Each routine builds a SQL
' string, runs it with Clas_MySQL.Query_Consult, reads the open recordset, and writes values
' through Set_Value_Field_Id or Set_Value_Field_Value_String. Control names are built from a base
' name plus an optional suffix, so the form must contain controls with those exact names. Failures
' are shown in a message box and not rethrown, so callers continue with whatever the form already
' holds.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region " Query Sistema Falcon "

    ''' <summary>
    ''' Fills one set of detail controls from the lowest-id detail row that matches the asset,
    ''' region and model. The control-name suffix comes from Alias_Value: with the default "Old" and
    ''' model "ODD" the id goes to "Txt_Id_Pat_Det_Old", while model "ODI" writes to the unsuffixed
    ''' "Txt_Id_Pat_Det".
    ''' </summary>
    Public Sub Set_Pat_Det_Movement(ByVal Form_Owner As Form, ByVal Id_Pat As Double, ByVal Id_Region As Long, _
                                    ByVal Date_Value As Date, ByVal Type_Model As String, Optional ByVal Alias_Value As String = "Old")

        Dim Reader As ADODB.Recordset = New ADODB.Recordset
        Dim Query As String = String.Empty

        Try
            ' A non-positive id or a blank model skips the query and leaves the form untouched. A
            ' Nothing Type_Model throws on Trim, and the Catch below turns that into a message
            ' box.
            If Id_Pat > 0 AndAlso Id_Region > 0 AndAlso Type_Model.Trim.Length > 0 Then


                ' Backticks are stripped from the database and table names so they cannot close
                ' the quoted identifiers early. ORDER BY id with LIMIT 0, 1 keeps only the oldest
                ' matching row.
                Query = "SELECT `id`, `id_pat`, `id_ordem_bd_vida`, `modelo_ordem_bd_vida`, `cod_ordem_bd_vida`, `sub_ordem_bd_vida` " & vbNewLine & _
                        "FROM `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Pat.Replace("`", "") & "_det` " & vbNewLine & _
                        "WHERE " & Get_Criterion_Patrimony(Id_Pat) & vbNewLine & _
                        " AND " & Get_Criterion_Region(Id_Region) & vbNewLine & _
                        " AND " & Get_Criterion_Pat_Model(Type_Model) & vbNewLine & _
                        "ORDER BY `id` ASC LIMIT 0, 1"

                If Clas_MySQL.Query_Consult(Query, Reader) Then
                    With Reader
                        If (.State = ADODB.ObjectStateEnum.adStateOpen) Then
                            If .RecordCount > 0 Then
                                ' Only the exact values "ODD" and "ODI" write anything. Any other
                                ' model still runs the query and closes the recordset, but changes
                                ' no control.
                                Select Case Type_Model
                                    Case "ODD"
                                        ' A blank Alias_Value drops the suffix entirely, so ""
                                        ' gives "Txt_Id_Pat_Det" rather than "Txt_Id_Pat_Det_".
                                        Set_Value_Field_Id(Form_Owner, _
                                                           "Txt_Id_Pat_Det" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), _
                                                           IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Modelo_Ordem_Bd_Vida" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), _
                                                                     IIf(IsDBNull(.Fields("modelo_ordem_bd_vida").Value), "", .Fields("modelo_ordem_bd_vida").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Cod_Ordem_Bd_Vida" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), _
                                                                     IIf(IsDBNull(.Fields("cod_ordem_bd_vida").Value), "", .Fields("cod_ordem_bd_vida").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Sub_Ordem_Bd_Vida" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), _
                                                                     IIf(IsDBNull(.Fields("sub_ordem_bd_vida").Value), "", .Fields("sub_ordem_bd_vida").Value))

                                    Case "ODI"
                                        ' Only the literal default "Old" is cleared here. An
                                        ' explicit alias such as "New" still produces
                                        ' "Txt_Id_Pat_Det_New" for ODI.
                                        If Alias_Value = "Old" Then Alias_Value = ""

                                        Set_Value_Field_Id(Form_Owner, _
                                                           "Txt_Id_Pat_Det" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), _
                                                           IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Modelo_Ordem_Bd_Vida" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), _
                                                                     IIf(IsDBNull(.Fields("modelo_ordem_bd_vida").Value), "", .Fields("modelo_ordem_bd_vida").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Cod_Ordem_Bd_Vida" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), _
                                                                     IIf(IsDBNull(.Fields("cod_ordem_bd_vida").Value), "", .Fields("cod_ordem_bd_vida").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Sub_Ordem_Bd_Vida" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), _
                                                                     IIf(IsDBNull(.Fields("sub_ordem_bd_vida").Value), "", .Fields("sub_ordem_bd_vida").Value))

                                End Select
                            End If

                            ' Close is reached only when the recordset opened. The Finally block
                            ' only drops the reference.
                            .Close()
                        End If
                    End With
                End If

            End If
        Catch ex As Exception
            ' The last ADODB connection error is preferred because it carries the server's
            ' message. The .NET exception text is the fallback when the connection reports no
            ' errors.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        Finally
            Reader = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Fills one control group per detail row of the asset, reading at most two rows in id order.
    ''' Each row's modelo_ordem_bd_vida value becomes the suffix: a row with model "ODD" fills
    ''' "Txt_Id_Pat_Det_ODD", "Txt_Pat_Det_Descricao_Bd_Vida_ODD" and the other fields with that
    ''' suffix.
    ''' </summary>
    Public Sub Set_Pat_Det_Rel(ByVal Form_Owner As Form, ByVal Id_Pat As Double)

        Dim Reader As ADODB.Recordset = New ADODB.Recordset
        Dim Query As String = String.Empty

        Dim Alias_Value As String = ""

        Try
            ' No region or model filter applies here. Every detail row of the asset is a
            ' candidate, and LIMIT 0, 2 keeps the two lowest ids.
            If Id_Pat > 0 Then
                Query = "SELECT `id`, `id_pat`, `id_ordem_bd_vida`, `modelo_ordem_bd_vida`, `cod_ordem_bd_vida`, `sub_ordem_bd_vida`,`descricao_bd_vida` " & vbNewLine & _
                        "FROM `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Pat.Replace("`", "") & "_det` " & vbNewLine & _
                        "WHERE " & Get_Criterion_Patrimony(Id_Pat) & vbNewLine & _
                        "ORDER BY `id` ASC LIMIT 0, 2"

                If Clas_MySQL.Query_Consult(Query, Reader) Then
                    With Reader
                        If (.State = ADODB.ObjectStateEnum.adStateOpen) Then
                            If .RecordCount > 0 Then
                                While Not .EOF
                                    ' The row's own model decides which controls it fills. If both
                                    ' rows share a model, the second row overwrites the first
                                    ' row's values.
                                    Alias_Value = IIf(IsDBNull(.Fields("modelo_ordem_bd_vida").Value), "", .Fields("modelo_ordem_bd_vida").Value)

                                    ' Rows whose model is null or empty are skipped, because they
                                    ' would produce names ending in a bare underscore.
                                    If Not Alias_Value = "" Then
                                        Set_Value_Field_Id(Form_Owner, _
                                                           "Txt_Id_Pat_Det_" & Alias_Value, _
                                                           IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Modelo_Ordem_Bd_Vida_" & Alias_Value, _
                                                                     IIf(IsDBNull(.Fields("modelo_ordem_bd_vida").Value), "", .Fields("modelo_ordem_bd_vida").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Cod_Ordem_Bd_Vida_" & Alias_Value, _
                                                                     IIf(IsDBNull(.Fields("cod_ordem_bd_vida").Value), "", .Fields("cod_ordem_bd_vida").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Sub_Ordem_Bd_Vida_" & Alias_Value, _
                                                                     IIf(IsDBNull(.Fields("sub_ordem_bd_vida").Value), "", .Fields("sub_ordem_bd_vida").Value))

                                        Set_Value_Field_Value_String(Form_Owner, _
                                                                     "Txt_Pat_Det_Descricao_Bd_Vida_" & Alias_Value, _
                                                                     IIf(IsDBNull(.Fields("descricao_bd_vida").Value), "", .Fields("descricao_bd_vida").Value))
                                    End If

                                    ' Without MoveNext the While loop would never reach EOF.
                                    .MoveNext()
                                End While

                            End If

                            .Close()
                        End If
                    End With
                End If

            End If
        Catch ex As Exception
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        Finally
            Reader = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Looks up a commercial service order in the LinkCenter "os" table, either by sequence number
    ''' or by protocol plus sub-protocol. It writes the identifiers, class and statuses to the form
    ''' and returns the completion date.
    ''' </summary>
    Public Function Set_Dmv_Os_Comercial(ByVal Form_Owner As Form, ByVal Sequence_Os As Long, ByVal Protocol As Double, ByVal Sub_Protocol As Long) As Date

        ' Now is the fallback result when the inputs allow no lookup, when no row is found, or
        ' when data_conclusao is null.
        Dim Result As Date = Now
        Dim Status As String = String.Empty, Status_Sub As String = String.Empty, Class_Name As String = String.Empty
        Dim Reader As ADODB.Recordset = New ADODB.Recordset
        Dim Query As String = String.Empty

        Try

            ' A protocol without a positive sub-protocol does not count as a key, so Sequence_Os 0
            ' with Protocol 5 and Sub_Protocol 0 skips everything and returns Now.
            If Sequence_Os > 0 OrElse (Protocol > 0 AndAlso Sub_Protocol > 0) Then

                Query = "SELECT `sequencia_os`, `id`, `id_sub`, `id_class_comercial`, `descr_class_comercial`, `data_conclusao`, `status`, `status_sub` " & vbNewLine & _
                        "FROM `" & Falcon_Sup.Clas_Main.Integracao.BD_LinkCenter.Replace("`", "") & "`.`os` " & vbNewLine & _
                        "WHERE "

                ' The sequence number wins when present. Sequence_Os 15 with Protocol 3 and
                ' Sub_Protocol 1 queries only "sequencia_os = 15", and the protocol pair is then
                ' shown as given, not as stored.
                If Sequence_Os > 0 Then
                    Query &= "`sequencia_os` = " & Sequence_Os
                ElseIf Protocol > 0 AndAlso Sub_Protocol > 0 Then
                    Query &= "`id` = " & Protocol & " AND `id_sub` = " & Sub_Protocol
                End If


                If Clas_MySQL.Query_Consult(Query, Reader) Then
                    With Reader
                        If (.State = ADODB.ObjectStateEnum.adStateOpen) Then
                            ' Only the current (first) row is read. With no ORDER BY, SQL does not
                            ' fix which row comes first when several match.
                            If .RecordCount > 0 Then
                                Result = IIf(IsDBNull(.Fields("data_conclusao").Value), Now, .Fields("data_conclusao").Value)
                                Status = IIf(IsDBNull(.Fields("status").Value), "", .Fields("status").Value).ToString.Trim
                                Status_Sub = IIf(IsDBNull(.Fields("status_sub").Value), "", .Fields("status_sub").Value).ToString.Trim
                                ' Missing keys are filled from the row so the form shows both ways
                                ' of identifying the order. These are ByVal copies, so the
                                ' caller's variables are unchanged.
                                If Sequence_Os = 0 Then Sequence_Os = IIf(IsDBNull(.Fields("sequencia_os").Value), 0, .Fields("sequencia_os").Value)
                                ' If either protocol part is zero, both parts are taken from the
                                ' row together, which keeps them from a single record.
                                If Protocol = 0 OrElse Sub_Protocol = 0 Then
                                    Protocol = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                    Sub_Protocol = IIf(IsDBNull(.Fields("id_sub").Value), 0, .Fields("id_sub").Value)
                                End If
                                ' The class shows as "id - description", for example 12 and "X"
                                ' give "12 - X". Because " - " is always added, a found row with
                                ' both columns null still yields " - ", which passes the length
                                ' check below.
                                Class_Name = IIf(IsDBNull(.Fields("id_class_comercial").Value), "", .Fields("id_class_comercial").Value) & " - " & _
                                                IIf(IsDBNull(.Fields("descr_class_comercial").Value), "", .Fields("descr_class_comercial").Value)
                            End If

                            .Close()
                        End If
                    End With
                End If

                ' These writes run even when no row was found. Any positive key passed in is still
                ' written to the form, while blank class and status values leave their controls as
                ' they were.
                If Sequence_Os > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Sequencia_Os", Sequence_Os)
                If Protocol > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Id_Os_Comercial", Protocol)
                If Sub_Protocol > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Id_Sub_Os_Comercial", Sub_Protocol)
                If Class_Name.Trim.Length > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Class_Comercial", Class_Name)
                If Status.Trim.Length > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Status_Os_Comercial", Status)
                If Status_Sub.Trim.Length > 0 Then Set_Value_Field_Value_String(Form_Owner, "Txt_Status_Sub_Os_Comercial", Status_Sub)

            End If

            Return Result

        Catch ex As Exception
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            ' After reporting the error, the caller gets the current time, as in the no-row case,
            ' so it cannot tell a failure from a missing completion date.
            Return Now
        Finally
            Reader = Nothing
        End Try

    End Function

#End Region

End Module
