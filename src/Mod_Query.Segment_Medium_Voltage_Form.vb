' Reads one medium-voltage segment row from a database view by its id and copies its values into
' named text controls on a caller-supplied form. The SQL is assembled as text from the integration
' schema name, the view name and an optional extra criterion, then run through
' Clas_MySQL.Query_Consult into an ADODB recordset. Null columns are mapped to empty strings,
' zeros or Nothing before any control is touched. Control names are a fixed prefix plus an
' optional "_" & alias suffix, so one form can hold several such blocks. Errors are reported in a
' message box and the function then returns False.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Segmento_Media_Tensao"

#Region "Set_Dmv_Segment_Medium_Voltage"

    ''' <summary>
    ''' Returns True only when a row was found and read; an Id of zero or below skips the query and
    ''' all control writes and returns False. When Alias_Value is non-blank after trimming, every
    ''' control name gets "_" &amp; Alias_Value appended, so alias "B" targets "Txt_Qt_Fios_B";
    ''' blank targets "Txt_Qt_Fios". Criterion is raw SQL inserted after " AND ".
    ''' </summary>
    Public Function Set_Dmv_Segment_Medium_Voltage(ByVal Form_Owner As Windows.Forms.Form, ByVal Id As Double, Optional Alias_Value As String = "", Optional Criterion As String = "") As Boolean

        Dim Register As String
        Dim Rst As New ADODB.Recordset

        Set_Dmv_Segment_Medium_Voltage = False

        ' These defaults matter when no row comes back: the two segment text fields are still
        ' written with these empty strings, while the guarded fields below see zero and are
        ' skipped.
        Dim Sg_Segmento_Media_Tensao As String = String.Empty
        Dim Ds_Segmento_Media_Tensao As String = String.Empty
        Dim Id_Regiao As Double = 0
        Dim Sg_Regiao As String = String.Empty
        Dim Ds_Regiao As String = String.Empty
        ' A DateTime set to Nothing holds DateTime.MinValue (year 1), which the 1900 comparison
        ' below filters out.
        Dim Dt_Instalacao As DateTime = Nothing
        Dim Dt_Retirado As DateTime = Nothing
        Dim Id_Situacao_Segmento_Media_Tensao As Double = 0
        Dim Sg_Situacao_Segmento_Media_Tensao As String = String.Empty
        Dim Ds_Situacao_Segmento_Media_Tensao As String = String.Empty
        Dim Vl_Comprimento As Double = 0
        Dim Vl_Total_Comprimento As Double = 0
        Dim Vl_Total_Kg_Fase As Double = 0
        Dim Vl_Total_Kg_Neutro As Double = 0
        Dim Vl_Fator_Conversao_Fase As Double = 0
        Dim Vl_Fator_Conversao_Neutro As Double = 0
        Dim Qt_Fios As Integer = 0
        Dim Qt_Fases As Integer = 0
        Dim Id_Segmento_Condutor As Double = 0
        Dim Sg_Segmento_Condutor As String = String.Empty
        Dim Ds_Segmento_Condutor As String = String.Empty
        Dim Id_Material_Almox_Fase As Double = 0
        Dim Ds_Material_Almox_Fase As String = String.Empty
        Dim Id_Material_Almox_Neutro As Double = 0
        Dim Ds_Material_Almox_Neutro As String = String.Empty
        ' Set to True only after a row has been copied into the locals; it becomes the function
        ' result.
        Dim Flag_Check As Boolean = False

        Try

            If Id > 0 Then

                ' Backticks are stripped from the schema and view names so they cannot close the
                ' surrounding quotes. With Id 15 and Criterion "`id_regiao` = 3" the tail reads
                ' "WHERE `id` = 15 AND `id_regiao` = 3"; a blank Criterion leaves only the id
                ' test.
                Register = "SELECT `id`, `sigla`, `descricao`, `id_regiao`, `sg_regiao`, `ds_regiao`, `dt_instalacao`, `dt_retirado`" & vbCrLf &
                           ", `vl_comprimento`, `vl_total_comprimento`, `vl_total_kg_fase`, `vl_total_kg_neutro`, `qt_fios`, `qt_fases`" & vbCrLf &
                           ", `id_segmento_condutor`, `sg_segmento_condutor`, `ds_segmento_condutor`, `vl_fator_conversao_fase`, `vl_fator_conversao_neutro`" & vbCrLf &
                           ", `id_situacao_segmento_media_tensao`, `sg_situacao_segmento_media_tensao`, `ds_situacao_segmento_media_tensao`" & vbCrLf &
                           ", `id_material_almox_fase`, `ds_material_almox_fase`" & vbCrLf &
                           ", `id_material_almox_neutro`, `ds_material_almox_neutro`" & vbCrLf &
                           "FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Segmento_Media_Tensao.Replace("`", "") & "` " & vbCrLf &
                           "WHERE `id` = " & CStr(Id) & IIf(Criterion.Trim.Length > 0, " AND " & Criterion, "")

                ' When Query_Consult returns False nothing is read, Flag_Check stays False, but
                ' the control writes below still run with the default values.
                If Clas_MySQL.Query_Consult(Register, Rst, True, True) Then

                    With Rst

                        ' Both the open state and a positive RecordCount are checked before
                        ' reading; only the current row's fields are read, so any further matching
                        ' rows are ignored.
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            If .RecordCount > 0 Then

                                ' IIf evaluates both branches, so each field's Value is read even
                                ' when null; the Object result is converted implicitly to the
                                ' local's type, and a null becomes "" or 0.
                                Sg_Segmento_Media_Tensao = IIf(IsDBNull(.Fields("sigla").Value), "", .Fields("sigla").Value)
                                Ds_Segmento_Media_Tensao = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)
                                Id_Regiao = IIf(IsDBNull(.Fields("id_regiao").Value), 0, .Fields("id_regiao").Value)
                                Sg_Regiao = IIf(IsDBNull(.Fields("sg_regiao").Value), "", .Fields("sg_regiao").Value)
                                Ds_Regiao = IIf(IsDBNull(.Fields("ds_regiao").Value), "", .Fields("ds_regiao").Value)
                                ' A null date column yields Nothing, i.e. DateTime.MinValue,
                                ' rather than an exception.
                                Dt_Instalacao = IIf(IsDBNull(.Fields("dt_instalacao").Value), Nothing, .Fields("dt_instalacao").Value)
                                Dt_Retirado = IIf(IsDBNull(.Fields("dt_retirado").Value), Nothing, .Fields("dt_retirado").Value)
                                Id_Situacao_Segmento_Media_Tensao = IIf(IsDBNull(.Fields("id_situacao_segmento_media_tensao").Value), 0, .Fields("id_situacao_segmento_media_tensao").Value)
                                Sg_Situacao_Segmento_Media_Tensao = IIf(IsDBNull(.Fields("sg_situacao_segmento_media_tensao").Value), "", .Fields("sg_situacao_segmento_media_tensao").Value)
                                Ds_Situacao_Segmento_Media_Tensao = IIf(IsDBNull(.Fields("ds_situacao_segmento_media_tensao").Value), "", .Fields("ds_situacao_segmento_media_tensao").Value)
                                Vl_Comprimento = IIf(IsDBNull(.Fields("vl_comprimento").Value), 0, .Fields("vl_comprimento").Value)
                                Vl_Total_Comprimento = IIf(IsDBNull(.Fields("vl_total_comprimento").Value), 0, .Fields("vl_total_comprimento").Value)
                                Vl_Total_Kg_Fase = IIf(IsDBNull(.Fields("vl_total_kg_fase").Value), 0, .Fields("vl_total_kg_fase").Value)
                                Vl_Total_Kg_Neutro = IIf(IsDBNull(.Fields("vl_total_kg_neutro").Value), 0, .Fields("vl_total_kg_neutro").Value)
                                Vl_Fator_Conversao_Fase = IIf(IsDBNull(.Fields("vl_fator_conversao_fase").Value), 0, .Fields("vl_fator_conversao_fase").Value)
                                Vl_Fator_Conversao_Neutro = IIf(IsDBNull(.Fields("vl_fator_conversao_neutro").Value), 0, .Fields("vl_fator_conversao_neutro").Value)
                                Qt_Fios = IIf(IsDBNull(.Fields("qt_fios").Value), 0, .Fields("qt_fios").Value)
                                Qt_Fases = IIf(IsDBNull(.Fields("qt_fases").Value), 0, .Fields("qt_fases").Value)
                                Id_Segmento_Condutor = IIf(IsDBNull(.Fields("id_segmento_condutor").Value), 0, .Fields("id_segmento_condutor").Value)
                                Sg_Segmento_Condutor = IIf(IsDBNull(.Fields("sg_segmento_condutor").Value), "", .Fields("sg_segmento_condutor").Value)
                                Ds_Segmento_Condutor = IIf(IsDBNull(.Fields("ds_segmento_condutor").Value), "", .Fields("ds_segmento_condutor").Value)
                                Id_Material_Almox_Fase = IIf(IsDBNull(.Fields("id_material_almox_fase").Value), 0, .Fields("id_material_almox_fase").Value)
                                Ds_Material_Almox_Fase = IIf(IsDBNull(.Fields("ds_material_almox_fase").Value), "", .Fields("ds_material_almox_fase").Value)
                                Id_Material_Almox_Neutro = IIf(IsDBNull(.Fields("id_material_almox_neutro").Value), 0, .Fields("id_material_almox_neutro").Value)
                                Ds_Material_Almox_Neutro = IIf(IsDBNull(.Fields("ds_material_almox_neutro").Value), "", .Fields("ds_material_almox_neutro").Value)

                                Flag_Check = True

                            End If
                            ' Close happens only inside the open-state check, after the row, if
                            ' any, has been copied out.
                            .Close()
                        End If

                    End With

                End If

                ' The two segment fields are written unconditionally, so a missing row clears them
                ' to empty strings.
                Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Segmento_Media_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Segmento_Media_Tensao)
                Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Segmento_Media_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Segmento_Media_Tensao)
                ' The three region controls are all keyed on Id_Regiao: with no region id,
                ' existing control content stays as it was, even if the sigla or description
                ' columns held text.
                If Id_Regiao > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Regiao)
                If Id_Regiao > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Regiao)
                If Id_Regiao > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Regiao)
                ' IsDate on a DateTime variable is always True; the effective filter is the
                ' comparison with the string "01/01/1900", converted implicitly to a date, which
                ' reads the same in day-first and month-first order. MinValue from a null column
                ' fails it, so the control is not written. Dates are shown as day, month and
                ' four-digit year.
                If IsDate(Dt_Instalacao) Then If Dt_Instalacao.Date > "01/01/1900" Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Instalacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Dt_Instalacao, "dd/MM/yyyy"))
                If IsDate(Dt_Retirado) Then If Dt_Retirado.Date > "01/01/1900" Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Retirado" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Dt_Retirado, "dd/MM/yyyy"))
                ' The status id gates its sigla and description the same way the region id does
                ' above.
                If Id_Situacao_Segmento_Media_Tensao > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Situacao_Segmento_Media_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Situacao_Segmento_Media_Tensao)
                If Id_Situacao_Segmento_Media_Tensao > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Situacao_Segmento_Media_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Situacao_Segmento_Media_Tensao)
                If Id_Situacao_Segmento_Media_Tensao > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Situacao_Segmento_Media_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Situacao_Segmento_Media_Tensao)
                ' Measurements and factors are written only when strictly positive, so zero, null
                ' and negative values all leave the control untouched.
                If Vl_Comprimento > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Comprimento" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Comprimento)
                If Vl_Total_Comprimento > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Total_Comprimento" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Total_Comprimento)
                If Vl_Total_Kg_Fase > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Total_Kg_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Total_Kg_Fase)
                If Vl_Total_Kg_Neutro > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Total_Kg_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Total_Kg_Neutro)
                If Vl_Fator_Conversao_Fase > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Fator_Conversao_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Fator_Conversao_Fase)
                If Vl_Fator_Conversao_Neutro > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Fator_Conversao_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Fator_Conversao_Neutro)
                ' Counts go through the integer setter; a null or zero count skips the write.
                If Qt_Fios > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Integer(Form_Owner, "Txt_Qt_Fios" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Qt_Fios)
                If Qt_Fases > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Integer(Form_Owner, "Txt_Qt_Fases" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Qt_Fases)
                ' Conductor id, sigla and description are written together only when the conductor
                ' id is positive.
                If Id_Segmento_Condutor > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Segmento_Condutor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Segmento_Condutor)
                If Id_Segmento_Condutor > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Segmento_Condutor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Segmento_Condutor)
                If Id_Segmento_Condutor > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Segmento_Condutor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Segmento_Condutor)
                ' Phase and neutral material ids each gate their own description.
                If Id_Material_Almox_Fase > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Material_Almox_Fase)
                If Id_Material_Almox_Fase > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Material_Almox_Fase)
                If Id_Material_Almox_Neutro > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Material_Almox_Neutro)
                If Id_Material_Almox_Neutro > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Material_Almox_Neutro)

            End If

            ' Reached after the Id guard either way, so Id of zero or below returns False here
            ' without an error.
            Set_Dmv_Segment_Medium_Voltage = Flag_Check

        Catch ex As Exception

            ' When the ADODB connection has collected errors, the description of the last one
            ' (index Count - 1) is shown instead of the .NET exception message.
            If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then
                Windows.Forms.MessageBox.Show("Erro: " & Clas_MySQL.Adodb_Connection.Errors(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description.ToString(), Clas_Main.Default_MessageBox_System, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
            Else
                Windows.Forms.MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
            End If

            ' Any exception forces False even if Flag_Check was already True.
            Set_Dmv_Segment_Medium_Voltage = False

        Finally
            ' Runs on both the success and the error path, dropping the recordset reference.
            Rst = Nothing
        End Try

    End Function

#End Region

#End Region

End Module
