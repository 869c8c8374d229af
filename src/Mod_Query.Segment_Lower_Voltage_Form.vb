' Loads one low-voltage segment row from a database view by its numeric id and copies its columns
' into named controls on a form the caller supplies. The single function builds a SELECT from
' schema and view names held on Clas_Main and Clas_Objetos and runs it through
' Clas_MySQL.Query_Consult into an ADODB recordset. It reads each column into a local, replacing
' nulls with zero, empty text or the default date, then pushes those locals into controls through
' the Clas_Objetos setters. The Boolean result tells whether a row was read, and exceptions are
' shown in a message box instead of being passed up.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Tabela Segmento Baixa Tensão"

#Region "Set"

    ''' <summary>
    ''' Returns True only when a row with this id was read. An Id at or below zero skips both the
    ''' query and every form write and yields False. Alias_Value picks which suffixed copy of the
    ''' controls is filled, and Criterion is an extra SQL condition joined to the id test with AND.
    ''' </summary>
    Public Function Set_Dmv_Segment_Lower_Voltage(ByVal Form_Owner As Form, ByVal Id As Double, Optional ByVal Alias_Value As String = "", Optional ByVal Criterion As String = "") As Boolean
        ' Stays False unless a row is read, so a failed query or an empty result both report
        ' False.
        Dim Validate As Boolean = False

        ' Each local starts at its empty value. When no row is read, the writes below still see
        ' zeros and empty strings and skip everything except the two text fields.
        Dim Sg As String = String.Empty
        Dim Ds As String = String.Empty
        Dim Id_Region As Double = 0
        Dim Sg_Regiao As String = String.Empty
        Dim Ds_Regiao As String = String.Empty
        Dim Dt_Instalation As Date = Nothing
        Dim Dt_Removed As Date = Nothing
        Dim Id_Situacao_Segmento_Baixa_Tensao As Double = 0
        Dim Sg_Situacao_Segmento_Baixa_Tensao As String = String.Empty
        Dim Ds_Situacao_Segmento_Baixa_Tensao As String = String.Empty
        Dim Vl_Length As Double = 0
        Dim Vl_Total_Length As Double = 0
        Dim Vl_Total_Kg_Phase As Double = 0
        Dim Vl_Total_Kg_Neutral As Double = 0
        Dim Vl_Fator_Conversao_Fase As Double = 0
        Dim Vl_Fator_Conversao_Neutro As Double = 0
        Dim Qt_Fios As Integer = 0
        Dim Qt_Fases As Integer = 0
        Dim Id_Segmento_Condutor As Double = 0
        Dim Sg_Segmento_Condutor As String = String.Empty
        Dim Ds_Segmento_Condutor As String = String.Empty
        Dim Id_Material_Almox_Fase As Double = 0.0
        Dim Ds_Material_Almox_Fase As String = String.Empty
        Dim Id_Material_Almox_Neutro As Double = 0.0
        Dim Ds_Material_Almox_Neutro As String = String.Empty

        Dim Rs As New ADODB.Recordset

        Dim Str_SQL As String = String.Empty

        Try
            If Id > 0 Then

                ' Backticks are stripped from the schema and view names before they are wrapped in
                ' backticks, so a name cannot end the quoting early. A Criterion that is blank
                ' after trimming adds nothing. Any other Criterion is appended verbatim, e.g. id 7
                ' with "x = 1" gives "WHERE `id` = 7 AND x = 1".
                Str_SQL = "SELECT `id`, `sigla`, `descricao`, `id_regiao`, `sg_regiao`, `ds_regiao`, `dt_instalacao`, `dt_retirado`" & vbNewLine &
                        ", `vl_comprimento`, `vl_total_comprimento`, `vl_total_kg_fase`, `vl_total_kg_neutro`, `qt_fios`, `qt_fases`" & vbNewLine &
                        ", `id_segmento_condutor`, `sg_segmento_condutor`, `ds_segmento_condutor`, `vl_fator_conversao_fase`, `vl_fator_conversao_neutro`" & vbNewLine &
                        ", `id_situacao_segmento_baixa_tensao`, `sg_situacao_segmento_baixa_tensao`, `ds_situacao_segmento_baixa_tensao`" & vbNewLine &
                        ", `id_material_almox_fase`, `ds_material_almox_fase`" & vbNewLine &
                        ", `id_material_almox_neutro`, `ds_material_almox_neutro`" & vbNewLine &
                        "FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Segmento_Baixa_Tensao.Replace("`", "") & "` " & vbNewLine &
                        "WHERE `id` = " & Id &
                        IIf(Criterion.Trim.Length > 0, " AND " & Criterion, "")


                ' When Query_Consult returns False the read is skipped, but the form writes below
                ' still run with the default values.
                If Clas_MySQL.Query_Consult(Str_SQL, Rs, True, True) Then
                    With Rs
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            ' Only the current row is read, and any further rows are ignored.
                            If .RecordCount > 0 Then
                                ' Each column maps DBNull to its local's empty value and otherwise
                                ' converts the field implicitly. A value that cannot convert
                                ' throws into the Catch before any control has been written.
                                Sg = IIf(IsDBNull(.Fields("sigla").Value), "", .Fields("sigla").Value)
                                Ds = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)
                                Id_Region = IIf(IsDBNull(.Fields("id_regiao").Value), 0, .Fields("id_regiao").Value)
                                Sg_Regiao = IIf(IsDBNull(.Fields("sg_regiao").Value), "", .Fields("sg_regiao").Value)
                                Ds_Regiao = IIf(IsDBNull(.Fields("ds_regiao").Value), "", .Fields("ds_regiao").Value)
                                ' A null date becomes Nothing, which as a Date is its default
                                ' value in year 1. The date writes below skip that value.
                                Dt_Instalation = IIf(IsDBNull(.Fields("dt_instalacao").Value), Nothing, .Fields("dt_instalacao").Value)
                                Dt_Removed = IIf(IsDBNull(.Fields("dt_retirado").Value), Nothing, .Fields("dt_retirado").Value)
                                Id_Situacao_Segmento_Baixa_Tensao = IIf(IsDBNull(.Fields("id_situacao_segmento_baixa_tensao").Value), 0, .Fields("id_situacao_segmento_baixa_tensao").Value)
                                Sg_Situacao_Segmento_Baixa_Tensao = IIf(IsDBNull(.Fields("sg_situacao_segmento_baixa_tensao").Value), "", .Fields("sg_situacao_segmento_baixa_tensao").Value)
                                Ds_Situacao_Segmento_Baixa_Tensao = IIf(IsDBNull(.Fields("ds_situacao_segmento_baixa_tensao").Value), "", .Fields("ds_situacao_segmento_baixa_tensao").Value)
                                Vl_Length = IIf(IsDBNull(.Fields("vl_comprimento").Value), 0, .Fields("vl_comprimento").Value)
                                Vl_Total_Length = IIf(IsDBNull(.Fields("vl_total_comprimento").Value), 0, .Fields("vl_total_comprimento").Value)
                                Vl_Total_Kg_Phase = IIf(IsDBNull(.Fields("vl_total_kg_fase").Value), 0, .Fields("vl_total_kg_fase").Value)
                                Vl_Total_Kg_Neutral = IIf(IsDBNull(.Fields("vl_total_kg_neutro").Value), 0, .Fields("vl_total_kg_neutro").Value)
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


                                ' Set only after every column has converted, so a conversion
                                ' failure leaves the result False.
                                Validate = True
                            End If
                            ' Closes the recordset on the normal path; the Finally block closes it
                            ' only if something left it open.
                            .Close()
                        End If
                    End With
                End If

                ' Each control name is the base name plus "_" and Alias_Value when the alias is
                ' not blank after trimming. Alias "2" targets "Txt_Sg_Segmento_Baixa_Tensao_2",
                ' and a blank alias targets the base name; the alias itself is appended untrimmed.
                ' These two text fields are written unconditionally, so when no row was read they
                ' receive empty strings.
                Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Segmento_Baixa_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg)
                Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Segmento_Baixa_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds)
                ' The region id, sigla and description are all gated on the region id being
                ' positive. A region text with a zero id is therefore not shown, and a missing
                ' region leaves these controls untouched by this call.
                If Id_Region > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Region)
                If Id_Region > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Regiao)
                If Id_Region > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Regiao)
                ' IsDate is always True for a Date variable, so the real filter is the comparison.
                ' A null date (year 1) or any date on or before the first of January 1900 is
                ' skipped. Dates that are written use a two-digit day, then a two-digit month,
                ' then a four-digit year.
                If IsDate(Dt_Instalation) Then If Dt_Instalation.Date > CDate("01/01/1900") Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Instalacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Dt_Instalation, "dd/MM/yyyy"))
                If IsDate(Dt_Removed) Then If Dt_Removed.Date > CDate("01/01/1900") Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Retirado" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Dt_Removed, "dd/MM/yyyy"))
                ' The three status fields follow the region rule and all depend on the status id
                ' being positive.
                If Id_Situacao_Segmento_Baixa_Tensao > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Situacao_Segmento_Baixa_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Situacao_Segmento_Baixa_Tensao)
                If Id_Situacao_Segmento_Baixa_Tensao > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Situacao_Segmento_Baixa_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Situacao_Segmento_Baixa_Tensao)
                If Id_Situacao_Segmento_Baixa_Tensao > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Situacao_Segmento_Baixa_Tensao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Situacao_Segmento_Baixa_Tensao)
                ' Lengths, weights and conversion factors are written only when strictly positive.
                ' A zero, negative or null value leaves the matching control untouched instead of
                ' showing 0.
                If Vl_Length > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Comprimento" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Length)
                If Vl_Total_Length > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Total_Comprimento" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Total_Length)
                If Vl_Total_Kg_Phase > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Total_Kg_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Total_Kg_Phase)
                If Vl_Total_Kg_Neutral > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Total_Kg_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Total_Kg_Neutral)
                If Vl_Fator_Conversao_Fase > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Fator_Conversao_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Fator_Conversao_Fase)
                If Vl_Fator_Conversao_Neutro > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Fator_Conversao_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Fator_Conversao_Neutro)
                ' Wire and phase counts use the integer setter under the same positive-only rule.
                If Qt_Fios > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Integer(Form_Owner, "Txt_Qt_Fios" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Qt_Fios)
                If Qt_Fases > 0 Then Call Clas_Objetos.Set_Value_Field_Value_Integer(Form_Owner, "Txt_Qt_Fases" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Qt_Fases)
                ' Conductor id, sigla and description are gated together on the conductor id.
                If Id_Segmento_Condutor > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Segmento_Condutor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Segmento_Condutor)
                If Id_Segmento_Condutor > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Segmento_Condutor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Segmento_Condutor)
                If Id_Segmento_Condutor > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Segmento_Condutor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Segmento_Condutor)
                ' Each material pair, phase then neutral, is written only when its own id is
                ' positive, so a description without an id is not shown.
                If Id_Material_Almox_Fase > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Material_Almox_Fase)
                If Id_Material_Almox_Fase > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Material_Almox_Fase)
                If Id_Material_Almox_Neutro > 0 Then Call Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Material_Almox_Neutro)
                If Id_Material_Almox_Neutro > 0 Then Call Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Material_Almox_Neutro)

            End If

            ' Returned from inside Try; the Finally block still runs before the caller receives
            ' the value.
            Return Validate

        Catch ex As Exception
            ' Errors recorded on the ADO connection take priority. When its Errors collection has
            ' entries, the last entry's description is shown instead of the .NET exception
            ' message.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            ' Any exception lands here and returns False after the message, whether it came from
            ' the query, a conversion or a control write. A failure during the writes can leave
            ' the form partly filled.
            Return False
        Finally
            ' Runs on every path. A recordset still open is closed here, then the reference is
            ' dropped.
            If Rs IsNot Nothing AndAlso Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
            Rs = Nothing
        End Try
    End Function

#End Region

#End Region

End Module
