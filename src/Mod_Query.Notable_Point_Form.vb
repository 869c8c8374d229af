' Loads one notable-point record by id from a database view and copies its values into named
' controls on a caller's form. Set_Dmv_Notable_Point builds a SELECT against the view in the
' integration database and reads it through Clas_MySQL.Query_Consult. It turns database nulls into
' 0, empty strings or Nothing, then hands each value to a Clas_Objetos setter. The setter finds
' its control by a base name plus an optional alias suffix. The Boolean result reports whether a
' row was read without error, and any failure is shown in a message box.
Imports ADODB
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Pontos Notáveis"

    ''' <summary>
    ''' Returns True only when Id is positive, a matching row exists and no exception occurs. With
    ''' Id of 0 or less no query runs, no control is touched and the result is False. Alias_Value
    ''' lets one form hold several copies of these controls: a blank or whitespace alias leaves
    ''' names as they are, while alias "Orig" turns "Txt_Sg_Regiao" into "Txt_Sg_Regiao_Orig".
    ''' Criterion is extra SQL joined to the id filter.
    ''' </summary>
    Public Function Set_Dmv_Notable_Point(ByVal Form_Owner As Form, ByVal Id As Double, Optional ByVal Alias_Value As String = "", Optional ByVal Criterion As String = "") As Boolean

        ' Every local starts empty or 0, so when no row is found, later writes see "no value"
        ' rather than data left from an earlier call.
        Dim Sg_Ponto_Notavel As String = String.Empty
        Dim Ds_Ponto_Notavel As String = String.Empty
        Dim Id_Regiao As Double = 0
        Dim Sg_Regiao As String = String.Empty
        Dim Ds_Regiao As String = String.Empty
        ' Nothing in a Date variable is Date.MinValue, which the 1900 checks further down treat as
        ' "no date".
        Dim Dt_Instalacao As Date = Nothing
        Dim Dt_Retirado As Date = Nothing
        Dim Id_Situacao_Ponto_Notavel As Double = 0
        Dim Sg_Situacao_Ponto_Notavel As String = String.Empty
        Dim Ds_Situacao_Ponto_Notavel As String = String.Empty
        Dim Id_Caracteristica As Double = 0
        Dim Sg_Caracteristica As String = String.Empty
        Dim Ds_Caracteristica As String = String.Empty
        Dim Id_Estrutura_Tipo As Double = 0
        Dim Sg_Estrutura_Tipo As String = String.Empty
        Dim Ds_Estrutura_Tipo As String = String.Empty
        Dim Id_Estrutura_Material As Double = 0
        Dim Sg_Estrutura_Material As String = String.Empty
        Dim Ds_Estrutura_Material As String = String.Empty
        Dim Id_Estrutura_Altura As Double = 0
        Dim Vl_Estrutura_Altura As Double = 0
        Dim Ds_Estrutura_Altura As String = String.Empty
        Dim Id_Estrutura_Esforco As Double = 0
        Dim Vl_Estrutura_Esforco As Double = 0
        Dim Ds_Estrutura_Esforco As String = String.Empty
        Dim Id_Material_Almox As Double = 0
        Dim Ds_Material_Almox As String = String.Empty
        ' Becomes the return value. It turns True only after a row's fields have all been read.
        Dim Locked As Boolean = False

        Dim Sql As String = String.Empty
        ' Created before the Try so the Finally block can always reach it, whether the query
        ' succeeded, found nothing or threw.
        Dim TmpRecordSet As New Recordset
        Try

            If Id > 0 Then 'Ver os dados do Ponto Notável

                ' The column names here must match the Fields(...) reads below. A column absent
                ' from the view makes its read throw, which ends in the Catch and a False result.
                Sql = "SELECT `id`,`sigla`,`descricao`, `id_regiao`, `sg_regiao`, `ds_regiao`, `dt_instalacao`, `dt_retirado`" &
                      vbCrLf & ", `id_situacao_ponto_notavel`, `sg_situacao_ponto_notavel`, `ds_situacao_ponto_notavel`" &
                      vbCrLf & ", `id_caracteristica`, `sg_caracteristica`, `ds_caracteristica`" &
                      vbCrLf & ", `id_estrutura_tipo`, `sg_estrutura_tipo`, `ds_estrutura_tipo`" &
                      vbCrLf & ", `id_estrutura_material`, `sg_estrutura_material`, `ds_estrutura_material`" &
                      vbCrLf & ", `id_estrutura_altura`, `vl_estrutura_altura`, `ds_estrutura_altura`" &
                      vbCrLf & ", `id_estrutura_esforco`, `vl_estrutura_esforco`, `ds_estrutura_esforco`" &
                      vbCrLf & ", `id_material_almox`, `ds_material_almox`"

                ' Backticks are stripped from the configured database and view names before they
                ' are wrapped in backticks, so the names cannot end the quoted identifier early.
                Sql &= vbCrLf & "FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Ponto_Notavel.Replace("`", "") & "` "

                ' Id is concatenated as a number, e.g. 42 gives "WHERE `id` = 42". A non-blank
                ' Criterion such as "`id_regiao` = 3" is appended verbatim, giving "WHERE `id` =
                ' 42 AND `id_regiao` = 3". A blank or whitespace-only Criterion adds nothing.
                Sql &= vbCrLf & "WHERE `id` = " & Id &
                       IIf(Criterion.Trim.Length > 0, " AND " & Criterion, "")

                'Carregar o Registo
                If Clas_MySQL.Query_Consult(Sql, TmpRecordSet, True, True) Then
                    ' Reading proceeds only when the recordset is open and not empty. Otherwise
                    ' Locked stays False and the locals keep their defaults.
                    With TmpRecordSet
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            ' The id filter is expected to match one row, and only the current
                            ' (first) record is read.
                            If .RecordCount > 0 Then

                                ' Each field is tested with IsDBNull, and nulls get a typed
                                ' default: "" for text and 0 for ids and values. The non-null
                                ' result comes back from IIf as Object and is converted on
                                ' assignment.
                                Sg_Ponto_Notavel = IIf(IsDBNull(.Fields("sigla").Value), "", .Fields("sigla").Value)
                                Ds_Ponto_Notavel = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)

                                Id_Regiao = IIf(IsDBNull(.Fields("id_regiao").Value) = True, 0, .Fields("id_regiao").Value)
                                Sg_Regiao = IIf(IsDBNull(.Fields("sg_regiao").Value) = True, "", .Fields("sg_regiao").Value)
                                Ds_Regiao = IIf(IsDBNull(.Fields("ds_regiao").Value) = True, "", .Fields("ds_regiao").Value)
                                ' A null date becomes Nothing, i.e. Date.MinValue, so the display
                                ' step later skips it.
                                Dt_Instalacao = IIf(IsDBNull(.Fields("dt_instalacao").Value) = True, Nothing, .Fields("dt_instalacao").Value)
                                Dt_Retirado = IIf(IsDBNull(.Fields("dt_retirado").Value) = True, Nothing, .Fields("dt_retirado").Value)

                                Id_Situacao_Ponto_Notavel = IIf(IsDBNull(.Fields("id_situacao_ponto_notavel").Value) = True, 0, .Fields("id_situacao_ponto_notavel").Value)
                                Sg_Situacao_Ponto_Notavel = IIf(IsDBNull(.Fields("sg_situacao_ponto_notavel").Value) = True, "", .Fields("sg_situacao_ponto_notavel").Value)
                                Ds_Situacao_Ponto_Notavel = IIf(IsDBNull(.Fields("ds_situacao_ponto_notavel").Value) = True, "", .Fields("ds_situacao_ponto_notavel").Value)

                                Id_Caracteristica = IIf(IsDBNull(.Fields("id_caracteristica").Value), 0, .Fields("id_caracteristica").Value)
                                Sg_Caracteristica = IIf(IsDBNull(.Fields("sg_caracteristica").Value), "", .Fields("sg_caracteristica").Value)
                                Ds_Caracteristica = IIf(IsDBNull(.Fields("ds_caracteristica").Value), "", .Fields("ds_caracteristica").Value)

                                Id_Estrutura_Tipo = IIf(IsDBNull(.Fields("id_estrutura_tipo").Value), 0, .Fields("id_estrutura_tipo").Value)
                                Sg_Estrutura_Tipo = IIf(IsDBNull(.Fields("sg_estrutura_tipo").Value), "", .Fields("sg_estrutura_tipo").Value)
                                Ds_Estrutura_Tipo = IIf(IsDBNull(.Fields("ds_estrutura_tipo").Value), "", .Fields("ds_estrutura_tipo").Value)

                                Id_Estrutura_Material = IIf(IsDBNull(.Fields("id_estrutura_material").Value), 0, .Fields("id_estrutura_material").Value)
                                Sg_Estrutura_Material = IIf(IsDBNull(.Fields("sg_estrutura_material").Value), "", .Fields("sg_estrutura_material").Value)
                                Ds_Estrutura_Material = IIf(IsDBNull(.Fields("ds_estrutura_material").Value), "", .Fields("ds_estrutura_material").Value)

                                Id_Estrutura_Altura = IIf(IsDBNull(.Fields("id_estrutura_altura").Value), 0, .Fields("id_estrutura_altura").Value)
                                Vl_Estrutura_Altura = IIf(IsDBNull(.Fields("vl_estrutura_altura").Value), 0, .Fields("vl_estrutura_altura").Value)
                                Ds_Estrutura_Altura = IIf(IsDBNull(.Fields("ds_estrutura_altura").Value), "", .Fields("ds_estrutura_altura").Value)

                                Id_Estrutura_Esforco = IIf(IsDBNull(.Fields("id_estrutura_esforco").Value), 0, .Fields("id_estrutura_esforco").Value)
                                Vl_Estrutura_Esforco = IIf(IsDBNull(.Fields("vl_estrutura_esforco").Value), 0, .Fields("vl_estrutura_esforco").Value)
                                Ds_Estrutura_Esforco = IIf(IsDBNull(.Fields("ds_estrutura_esforco").Value), "", .Fields("ds_estrutura_esforco").Value)

                                Id_Material_Almox = IIf(IsDBNull(.Fields("id_material_almox").Value), 0, .Fields("id_material_almox").Value)
                                Ds_Material_Almox = IIf(IsDBNull(.Fields("ds_material_almox").Value), "", .Fields("ds_material_almox").Value)

                                ' Set only after every field read succeeded, so True means the
                                ' record was fully loaded.
                                Locked = True
                            End If
                            ' Closed as soon as the row is copied into locals. The Finally block
                            ' closes it only if an exception left it open.
                            .Close()
                        End If
                    End With
                End If

                ' The code and description are written whenever Id is positive, even if no row was
                ' found. In that case they receive empty strings and the two controls are cleared.
                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Ponto_Notavel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Ponto_Notavel)
                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Ponto_Notavel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Ponto_Notavel)

                ' The region id, code and description are written only when the region id is
                ' positive. With a zero or null id the three controls keep whatever they held
                ' before.
                If Id_Regiao > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Regiao)
                If Id_Regiao > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Regiao)
                If Id_Regiao > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Regiao)

                ' Only dates after 1 January 1900 are shown. Date.MinValue from a null fails the
                ' test and leaves the control untouched. The shown format is day/month/year, e.g.
                ' 5 March 2021 becomes "05/03/2021". "01/01/1900" names the same day whichever
                ' day/month order the current culture parses.
                If IsDate(Dt_Instalacao) Then
                    If Dt_Instalacao.Date > CDate("01/01/1900") Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Instalacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Dt_Instalacao, "dd/MM/yyyy"))
                End If

                ' The removal date follows the same rule as the installation date: shown only when
                ' later than 1900, otherwise the control is not written.
                If IsDate(Dt_Retirado) Then
                    If Dt_Retirado.Date > CDate("01/01/1900") Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Retirado" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Dt_Retirado, "dd/MM/yyyy"))
                End If

                ' The status trio is gated on its id like the region: nothing is written for a
                ' zero or null status id.
                If Id_Situacao_Ponto_Notavel > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Situacao_Ponto_Notavel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Situacao_Ponto_Notavel)
                If Id_Situacao_Ponto_Notavel > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Situacao_Ponto_Notavel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Situacao_Ponto_Notavel)
                If Id_Situacao_Ponto_Notavel > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Situacao_Ponto_Notavel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Situacao_Ponto_Notavel)

                ' The characteristic id, code and description are written only together, and only
                ' when the id is positive.
                If Id_Caracteristica > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Caracteristica" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Caracteristica)
                If Id_Caracteristica > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Caracteristica" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Caracteristica)
                If Id_Caracteristica > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Caracteristica" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Caracteristica)

                ' The structure type is gated on its id, so a zero id leaves all three controls as
                ' they were.
                If Id_Estrutura_Tipo > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Estrutura_Tipo" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Estrutura_Tipo)
                If Id_Estrutura_Tipo > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Estrutura_Tipo" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Estrutura_Tipo)
                If Id_Estrutura_Tipo > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Estrutura_Tipo" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Estrutura_Tipo)

                ' The structure material follows the same rule: its three controls are written
                ' only for a positive id.
                If Id_Estrutura_Material > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Estrutura_Material" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Estrutura_Material)
                If Id_Estrutura_Material > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Estrutura_Material" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Estrutura_Material)
                If Id_Estrutura_Material > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Estrutura_Material" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Estrutura_Material)

                ' The height value goes through the decimal setter rather than the string one.
                ' Like the description, it is written only when the height id is positive, so a
                ' value stored with a zero id is never shown.
                If Id_Estrutura_Altura > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Estrutura_Altura" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Estrutura_Altura)
                If Id_Estrutura_Altura > 0 Then Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Estrutura_Altura" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Estrutura_Altura)
                If Id_Estrutura_Altura > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Estrutura_Altura" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Estrutura_Altura)

                ' The effort trio mirrors the height trio: a positive id gates the id, the decimal
                ' value and the description.
                If Id_Estrutura_Esforco > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Estrutura_Esforco" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Estrutura_Esforco)
                If Id_Estrutura_Esforco > 0 Then Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Estrutura_Esforco" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Estrutura_Esforco)
                If Id_Estrutura_Esforco > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Estrutura_Esforco" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Estrutura_Esforco)

                ' Only the id and description exist for this item, and both are written only when
                ' the id is positive.
                If Id_Material_Almox > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Material_Almox)
                If Id_Material_Almox > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Material_Almox)
            End If

            ' Reached after all form writes, so True here also means every setter call completed.
            Return Locked
        Catch ex As Exception
            ' The last error in the ADO connection's Errors collection is shown in preference to
            ' the .NET exception message, and the exception's own text is used only when that
            ' collection is empty.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString(), Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            ' Any exception yields False, even if the row was read and some controls were already
            ' filled. The form may therefore be left partly updated.
            Return False
        Finally
            ' Drops the reference in every exit path. A recordset still open after a failure is
            ' closed here first.
            If TmpRecordSet IsNot Nothing AndAlso TmpRecordSet.State = ADODB.ObjectStateEnum.adStateOpen Then TmpRecordSet.Close()
            TmpRecordSet = Nothing
        End Try

    End Function

#End Region

End Module
