' Loads one row from the view named by CO_View_Ramal_Ligacao, in the database named by
' Integracao.BD_Falcon, and copies its columns into text boxes on a form the caller passes in.
' Set_Dmv_Call_Extension builds a SELECT by numeric id plus an optional extra condition and hands
' it to Query_Consult, which fills the recordset. It reads each column into a local, putting an
' empty, zero or 1900 default in place of DBNull, and closes the recordset. Only after that does
' it write values to the controls. Each control name is a fixed prefix plus an optional alias
' suffix, so one form can hold several copies of the same fields. The function returns True only
' when a row was read, and on an exception it shows a message box and returns False.
Imports ADODB

Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_Objetos
Imports Falcon_Sup.Clas_Calculo
Imports Falcon_Sup.Clas_MySQL

Imports Falcon_Dic.Mod_Conversao
Imports Falcon_Dic.Mod_Forms

Partial Public Module Mod_Query

#Region "Query"

#Region "Pesquisa"


#Region "Integração"

#Region "Call Extension (DMV)"

    ''' <summary>
    ''' (SELECT) / Retorna os dados do registro conforme o Id passado e seta no Form passado.
    ''' </summary>
    ''' <remarks>
    ''' Retorna os dados do registro conforme o Id passado e seta no Form passado.
    ''' </remarks>
    Public Function Set_Dmv_Call_Extension(Form_Owner As Form _
                                            , Id As Double _
                                            , Optional Alias_Value As String = "" _
                                            , Optional Criterion As String = "") As Boolean
        ' These locals hold their defaults whenever no row is read, so the control section below
        ' can still run safely: empty strings, zeros and unset dates all count as "absent" and are
        ' not written.
        Dim A_Sg_Ramal_Ligacao As String = String.Empty
        Dim A_Ds_Ramal_Ligacao As String = String.Empty

        ' A Date initialised to Nothing is the minimum date (year 1). That is below the 1900
        ' threshold checked later, so an unread date is never written to the form.
        Dim A_Dt_Instalacao As Date = Nothing
        Dim A_Dt_Retirado As Date = Nothing

        Dim A_Id_Regiao As Double = Nothing
        Dim A_Sg_Regiao As String = String.Empty
        Dim A_Ds_Regiao As String = String.Empty

        Dim A_Id_Situacao_Ramal_Ligacao As Double = Nothing
        Dim A_Sg_Situacao_Ramal_Ligacao As String = String.Empty
        Dim A_Ds_Situacao_Ramal_Ligacao As String = String.Empty

        Dim A_Vl_Comprimento As Double = Nothing
        Dim A_Vl_Total_Comprimento As Double = Nothing

        Dim A_Vl_Total_Kg_Fase As Double = Nothing
        Dim A_Vl_Total_Kg_Neutro As Double = Nothing
        Dim A_Qt_Fios As Integer = Nothing
        Dim A_Qt_Fases As Integer = Nothing

        Dim A_Id_Segmento_Condutor As Double = Nothing
        Dim A_Sg_Segmento_Condutor As String = String.Empty
        Dim A_Ds_Segmento_Condutor As String = String.Empty

        Dim A_Id_Material_Almox_Fase As Double = Nothing
        Dim A_Ds_Material_Almox_Fase As String = String.Empty
        Dim A_Id_Material_Almox_Neutro As Double = Nothing
        Dim A_Ds_Material_Almox_Neutro As String = String.Empty

        ' Ok becomes True only once every column of a found row has been copied, and it is the
        ' function's result.
        Dim Ok As Boolean = Nothing

        Dim Sql As String = String.Empty

        Dim Rst As New ADODB.Recordset

        Try
            ' ************
            ' * Recordset * 
            ' ************

            If Id > 0 Then
                ' The query runs only for a positive Id. For zero or a negative Id the locals stay
                ' at their defaults, no control is touched, and the function returns False.
                Sql = ""
                Sql &= "SELECT `id`, `sigla`, `descricao`, `dt_retirado`, `dt_instalacao`" & vbCrLf
                Sql &= ", `id_regiao`, `sg_regiao`, `ds_regiao` " & vbCrLf
                Sql &= ", `id_situacao_ramal_ligacao`, `sg_situacao_ramal_ligacao`, `ds_situacao_ramal_ligacao` " & vbCrLf
                Sql &= ", `vl_comprimento`, `vl_total_comprimento`, `vl_total_kg_fase`, `vl_total_kg_neutro`, `qt_fios`, `qt_fases`" & vbCrLf
                Sql &= ", `id_segmento_condutor`, `sg_segmento_condutor`, `ds_segmento_condutor`" & vbCrLf
                Sql &= ", `id_material_almox_fase`, `ds_material_almox_fase`" & vbCrLf
                Sql &= ", `id_material_almox_neutro`, `ds_material_almox_neutro`" & vbCrLf

                ' Backticks are stripped from both names before they are wrapped in backticks, so
                ' neither name can end the quoted identifier early.
                Sql &= "FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_View_Ramal_Ligacao.Replace("`", "") & "` " & vbCrLf
                ' Criterion is appended verbatim after AND when it is not blank. For example, Id 5
                ' and Criterion "x = 1" give "WHERE `id` = 5 AND x = 1", while a blank Criterion
                ' gives just "WHERE `id` = 5".
                Sql &= "WHERE `id` = " & Id & IIf(Criterion.Trim.Length > 0, " AND " & Criterion, "")

                ' Retorna para a funçao o recordset solicitado
                If Query_Consult(Sql, Rst, True, True) Then
                    With Rst
                        ' Columns are read only from an open recordset, and only when it has at
                        ' least one record. Just the current (first) row is used.
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            If .RecordCount > 0 Then
                                ' IIf evaluates both branches, and the null test picks the
                                ' default. Text columns fall back to "", numeric ones to 0 and
                                ' dates to 01/01/1900.
                                A_Sg_Ramal_Ligacao = IIf(IsDBNull(!sigla.Value), "", !sigla.Value)

                                A_Ds_Ramal_Ligacao = IIf(IsDBNull(!descricao.Value), "", !descricao.Value)

                                ' The string "01/01/1900" converts to 1 January 1900 whether it is
                                ' read day-first or month-first. That date acts as the "no date"
                                ' marker, which the control section filters out.
                                A_Dt_Instalacao = IIf(IsDBNull(!dt_instalacao.Value), "01/01/1900", !dt_instalacao.Value)

                                A_Dt_Retirado = IIf(IsDBNull(!dt_retirado.Value), "01/01/1900", !dt_retirado.Value)

                                A_Id_Regiao = IIf(IsDBNull(!id_regiao.Value), 0, !id_regiao.Value)

                                A_Sg_Regiao = IIf(IsDBNull(!sg_regiao.Value), "", !sg_regiao.Value)

                                A_Ds_Regiao = IIf(IsDBNull(!ds_regiao.Value), "", !ds_regiao.Value)

                                A_Id_Situacao_Ramal_Ligacao = IIf(IsDBNull(!id_situacao_ramal_ligacao.Value), 0, !id_situacao_ramal_ligacao.Value)

                                A_Sg_Situacao_Ramal_Ligacao = IIf(IsDBNull(!sg_situacao_ramal_ligacao.Value), "", !sg_situacao_ramal_ligacao.Value)

                                A_Ds_Situacao_Ramal_Ligacao = IIf(IsDBNull(!ds_situacao_ramal_ligacao.Value), "", !ds_situacao_ramal_ligacao.Value)

                                A_Vl_Comprimento = IIf(IsDBNull(!vl_comprimento.Value), 0, !vl_comprimento.Value)

                                A_Vl_Total_Comprimento = IIf(IsDBNull(!vl_total_comprimento.Value), 0, !vl_total_comprimento.Value)

                                A_Vl_Total_Kg_Fase = IIf(IsDBNull(!vl_total_kg_fase.Value), 0, !vl_total_kg_fase.Value)

                                A_Vl_Total_Kg_Neutro = IIf(IsDBNull(!vl_total_kg_neutro.Value), 0, !vl_total_kg_neutro.Value)

                                A_Qt_Fios = IIf(IsDBNull(!qt_fios.Value), 0, !qt_fios.Value)

                                A_Qt_Fases = IIf(IsDBNull(!qt_fases.Value), 0, !qt_fases.Value)

                                A_Id_Segmento_Condutor = IIf(IsDBNull(!id_segmento_condutor.Value), 0, !id_segmento_condutor.Value)

                                A_Sg_Segmento_Condutor = IIf(IsDBNull(!sg_segmento_condutor.Value), "", !sg_segmento_condutor.Value)

                                A_Ds_Segmento_Condutor = IIf(IsDBNull(!ds_segmento_condutor.Value), "", !ds_segmento_condutor.Value)

                                A_Id_Material_Almox_Fase = IIf(IsDBNull(!id_material_almox_fase.Value), 0, !id_material_almox_fase.Value)

                                A_Ds_Material_Almox_Fase = IIf(IsDBNull(!ds_material_almox_fase.Value), "", !ds_material_almox_fase.Value)

                                A_Id_Material_Almox_Neutro = IIf(IsDBNull(!id_material_almox_neutro.Value), 0, !id_material_almox_neutro.Value)

                                A_Ds_Material_Almox_Neutro = IIf(IsDBNull(!ds_material_almox_neutro.Value), "", !ds_material_almox_neutro.Value)

                                ' If reading any column throws, this line is skipped and the Catch
                                ' block sets the result to False.
                                Ok = True
                            End If
                            ' The recordset is closed inside the open-state check, right after
                            ' reading, whether or not a record was found.
                            .Close()
                        End If
                    End With
                End If

            End If
            ' ************
            ' * Controls * 
            ' ************

            If A_Sg_Ramal_Ligacao.Trim.Length > 0 Then
                ' Control names take an "_" plus Alias_Value suffix when the alias is not blank,
                ' so alias "2" targets "Txt_Sg_Ramal_Ligacao_2". Blank values are skipped, which
                ' leaves any text already in the control untouched rather than clearing it.
                Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Ramal_Ligacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Sg_Ramal_Ligacao)
            End If
            If A_Ds_Ramal_Ligacao.Trim.Length > 0 Then
                Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Ramal_Ligacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Ds_Ramal_Ligacao)
            End If

            ' IsDate on a Date variable always passes, so the comparison with 1900 is what
            ' filters. Both the 1900 marker and the unset minimum date fail it. A real date such
            ' as 5 March 2021 is written as "05/03/2021".
            If IsDate(A_Dt_Instalacao) Then
                If A_Dt_Instalacao.Date > "01/01/1900" Then
                    Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Instalacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(A_Dt_Instalacao, "dd/MM/yyyy"))
                End If
            End If
            If IsDate(A_Dt_Retirado) Then
                If A_Dt_Retirado.Date > "01/01/1900" Then
                    Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Retirado" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(A_Dt_Retirado, "dd/MM/yyyy"))
                End If
            End If

            ' The region id, sigla and description are written only when the id is positive. A
            ' description without a valid id is therefore never shown, and the three fields stay
            ' in step with one another.
            If A_Id_Regiao > 0 Then
                Set_Value_Field_Id(Form_Owner, "Txt_Id_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Id_Regiao)
            End If
            If A_Id_Regiao > 0 Then
                Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Sg_Regiao)
            End If
            If A_Id_Regiao > 0 Then
                Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Ds_Regiao)
            End If

            ' This block follows the same id-gated pattern: sigla and description appear only
            ' together with a positive situation id.
            If A_Id_Situacao_Ramal_Ligacao > 0 Then
                Set_Value_Field_Id(Form_Owner, "Txt_Id_Situacao_Ramal_Ligacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Id_Situacao_Ramal_Ligacao)
            End If
            If A_Id_Situacao_Ramal_Ligacao > 0 Then
                Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Situacao_Ramal_Ligacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Sg_Situacao_Ramal_Ligacao)
            End If
            If A_Id_Situacao_Ramal_Ligacao > 0 Then
                Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Situacao_Ramal_Ligacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Ds_Situacao_Ramal_Ligacao)
            End If

            ' Measurements are written through the decimal setter only when greater than zero. A
            ' zero, negative or null length leaves the control as it was.
            If A_Vl_Comprimento > 0 Then
                Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Comprimento" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Vl_Comprimento)
            End If
            If A_Vl_Total_Comprimento > 0 Then
                Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Total_Comprimento" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Vl_Total_Comprimento)
            End If

            If A_Vl_Total_Kg_Fase > 0 Then
                Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Total_Kg_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Vl_Total_Kg_Fase)
            End If
            If A_Vl_Total_Kg_Neutro > 0 Then
                Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Total_Kg_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Vl_Total_Kg_Neutro)
            End If
            ' The wire and phase counts go through the integer setter under the same rule, so a
            ' count of 0 is not displayed.
            If A_Qt_Fios > 0 Then
                Set_Value_Field_Value_Integer(Form_Owner, "Txt_Qt_Fios" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Qt_Fios)
            End If
            If A_Qt_Fases > 0 Then
                Set_Value_Field_Value_Integer(Form_Owner, "Txt_Qt_Fases" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Qt_Fases)
            End If

            ' The conductor segment's id, sigla and description are all gated on the id being
            ' positive.
            If A_Id_Segmento_Condutor > 0 Then
                Set_Value_Field_Id(Form_Owner, "Txt_Id_Segmento_Condutor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Id_Segmento_Condutor)
            End If
            If A_Id_Segmento_Condutor > 0 Then
                Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Segmento_Condutor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Sg_Segmento_Condutor)
            End If
            If A_Id_Segmento_Condutor > 0 Then
                Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Segmento_Condutor" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Ds_Segmento_Condutor)
            End If

            ' The phase material's description is shown only when its id is positive, matching the
            ' id control beside it.
            If A_Id_Material_Almox_Fase > 0 Then
                Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Id_Material_Almox_Fase)
            End If
            If A_Id_Material_Almox_Fase > 0 Then
                Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox_Fase" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Ds_Material_Almox_Fase)
            End If

            ' The neutral material uses the same id gate as the phase material above.
            If A_Id_Material_Almox_Neutro > 0 Then
                Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Id_Material_Almox_Neutro)
            End If
            If A_Id_Material_Almox_Neutro > 0 Then
                Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox_Neutro" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), A_Ds_Material_Almox_Neutro)
            End If

            ' The result says whether a row was read, not whether any control changed. A found row
            ' whose columns are all null returns True yet writes nothing.
            Set_Dmv_Call_Extension = Ok

        Catch ex As Exception

            ' When the ADODB connection holds errors, the description of the last one is shown.
            ' Otherwise the .NET exception message is shown instead.
            If Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString(), Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' The caller gets False after any exception, even when some controls were already
            ' written before it occurred.
            Set_Dmv_Call_Extension = False

        Finally

            ' Only the reference to the recordset is dropped here. Closing is done inside the Try,
            ' after the record is read.
            Rst = Nothing

        End Try

    End Function


    Public Sub Upd_Reverse_Call_Extension(Id_Call_Extension As Long _
                                           , Id_Situation As Long _
                                           , Optional Date_Value As Date = Nothing)
    End Sub


#End Region


#End Region


#End Region


#End Region

End Module
