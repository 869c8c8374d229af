Imports ADODB
Imports Falcon_Sup

Partial Public Module Mod_Query

    ''' <summary>
    ''' Looks up one row of a transformer view by its Id, optionally narrowed by an extra SQL
    ''' condition, and copies its columns into named controls on the given form. Each column is read
    ''' with a fallback for database NULL: 0 for ids and values, an empty string for text, and the
    ''' date 01/01/1900 for dates. Control names are the base name, plus "_" and Alias_Value when
    ''' the alias is not blank, so one form can hold several sets of the same fields, e.g.
    ''' Alias_Value "Novo" targets "Txt_Nr_Serie_Novo". A control is written only when its value
    ''' passes a guard, and nothing is ever cleared, so controls that are skipped keep whatever they
    ''' showed before. The result is True only when a row was read; it is False when Id is not
    ''' positive, when the query returns no row, or when an exception occurs, in which case an error
    ''' message box is shown first.
    ''' </summary>
    Public Function Set_Dmv_Eq_Transformer(ByVal Form_Owner As Form, ByVal Id As Double _
                                        , Optional ByVal Alias_Value As String = "" _
                                        , Optional ByVal Criterion As String = "") As Boolean
        ' These defaults of zero, empty and Date.MinValue double as "no value" markers: the
        ' form-writing block below tests them, so a failed or empty query leaves every control
        ' untouched. Description and serial number are written only when they are non-blank after
        ' trimming. Each region, situation, position, owner, apparent power, transformer type,
        ' phase/pole and material group is written only when its id is above zero; that id also
        ' gates its sibling abbreviation, description and value fields, even when those hold text.
        Dim EqTransformador_Id As Double = 0
        Dim EqTransformador_Ds As String = String.Empty
        Dim EqTransformador_NrSerie As String = String.Empty
        ' Date.MinValue is not after 1900, so if no row is read the date controls are skipped just
        ' as they are for NULL dates.
        Dim EqTransformador_Dt_Retirado As Date = Date.MinValue
        Dim EqTransformador_Dt_Instalacao As Date = Date.MinValue
        Dim EqTransformador_IdRegiao As Double = 0
        Dim EqTransformador_SgRegiao As String = String.Empty
        Dim EqTransformador_DsRegiao As String = String.Empty
        Dim EqTransformador_IdSituacao As Double = 0
        Dim EqTransformador_SgSituacao As String = String.Empty
        Dim EqTransformador_DsSituacao As String = String.Empty
        Dim EqTransformador_IdPosicao As Double = 0
        Dim EqTransformador_SgPosicao As String = String.Empty
        Dim EqTransformador_DsPosicao As String = String.Empty
        Dim EqTransformador_IdProprietario As Double = 0
        Dim EqTransformador_SgProprietario As String = String.Empty
        Dim EqTransformador_DsProprietario As String = String.Empty
        Dim EqTransformador_IdTpoPotAparente As Double = 0
        Dim EqTransformador_VlTpoPotAparente As Double = 0
        Dim EqTransformador_DsTpoPotAparente As String = String.Empty
        Dim EqTransformador_IdTpoTransf As Double = 0
        Dim EqTransformador_SgTpoTransf As String = String.Empty
        Dim EqTransformador_DsTpoTransf As String = String.Empty
        Dim EqTransformador_IdTpoFasePolo As Double = 0
        Dim EqTransformador_SgTpoFasePolo As String = String.Empty
        Dim EqTransformador_DsTpoFasePolo As String = String.Empty
        Dim EqTransformador_IdMaterial As Double = 0
        Dim EqTransformador_DsMaterial As String = String.Empty

        ' Set to True only inside the branch that reads a record; every other path leaves it
        ' False.
        Dim Retorno As Boolean = False

        Dim Str_Sql As String = String.Empty
        ' Created before the Try so the Finally block can release it on every path, including
        ' after an exception.
        Dim Rs_Query As New Recordset

        Try
            ' An Id of zero or below skips both the query and all form updates, so the function
            ' returns False without touching the form.
            If Id > 0 Then
                ' The database and view names have any backticks removed before they are wrapped
                ' in backticks. Criterion is appended unchanged after " AND " when non-blank, so
                ' it must be a complete condition on the view's columns. Example: Id 15 with
                ' Criterion "id_regiao = 2" ends the statement with "WHERE `id` = 15 AND id_regiao
                ' = 2"; with an empty Criterion it ends at "WHERE `id` = 15".
                Str_Sql = "SELECT `id`, `nr_serie`, `descricao`, `dt_retirado`, `dt_instalacao` , `id_regiao`, `sg_regiao`, `ds_regiao` " & vbCrLf & _
                          ", `id_situacao_eq_transformador`, `sg_situacao_eq_transformador`, `ds_situacao_eq_transformador` " & vbCrLf & _
                          ", `id_posicao_eq_transformador`, `sg_posicao_eq_transformador`, `ds_posicao_eq_transformador` " & vbCrLf & _
                          ", `id_proprietario`, `sg_proprietario`, `ds_proprietario` " & vbCrLf & _
                          ", `id_tipo_potencia_aparente`, `vl_tipo_potencia_aparente`, `ds_tipo_potencia_aparente`" & vbCrLf & _
                          ", `id_tipo_transformador`, `sg_tipo_transformador`, `ds_tipo_transformador` " & vbCrLf & _
                          ", `id_tipo_fases_polos`, `sg_tipo_fases_polos`, `ds_tipo_fases_polos`" & vbCrLf & _
                          ", `id_material_almox`, `ds_material_almox`" & vbCrLf & _
                          "FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Eq_Transformador.Replace("`", "") & "` " & vbCrLf & _
                          "WHERE `id` = " & Id & IIf(Criterion.Trim.Length > 0, " AND " & Criterion, "")

                ' The recordset is read only when Query_Consult reports success; on a False result
                ' the locals keep their defaults and no control is written, yet the function still
                ' reaches its normal return with False.
                If Clas_MySQL.Query_Consult(Str_Sql, Rs_Query, True, True) Then
                    With Rs_Query
                        ' Checking the state first avoids reading RecordCount or Fields on a
                        ' recordset that was never opened.
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            ' Only the row at the current position is read; if more rows match,
                            ' the rest are ignored.
                            If .RecordCount > 0 Then
                                ' IIf evaluates both branches, so each field value is fetched
                                ' twice; the DBNull test only selects which result is kept, and
                                ' assignment then converts it to the local's type.
                                EqTransformador_Ds = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)
                                EqTransformador_NrSerie = IIf(IsDBNull(.Fields("nr_serie").Value), "", .Fields("nr_serie").Value)
                                ' A NULL date becomes the string "01/01/1900", which is converted
                                ' to a Date on assignment. That string reads the same in day-first
                                ' and month-first cultures, and the writing block later treats it
                                ' as "no date".
                                EqTransformador_Dt_Instalacao = IIf(IsDBNull(.Fields("dt_instalacao").Value), "01/01/1900", .Fields("dt_instalacao").Value)
                                EqTransformador_Dt_Retirado = IIf(IsDBNull(.Fields("dt_retirado").Value), "01/01/1900", .Fields("dt_retirado").Value)
                                EqTransformador_IdRegiao = IIf(IsDBNull(.Fields("id_regiao").Value), 0, .Fields("id_regiao").Value)
                                EqTransformador_SgRegiao = IIf(IsDBNull(.Fields("sg_regiao").Value), "", .Fields("sg_regiao").Value)
                                EqTransformador_DsRegiao = IIf(IsDBNull(.Fields("ds_regiao").Value), "", .Fields("ds_regiao").Value)
                                EqTransformador_IdSituacao = IIf(IsDBNull(.Fields("id_situacao_eq_transformador").Value), 0, .Fields("id_situacao_eq_transformador").Value)
                                EqTransformador_SgSituacao = IIf(IsDBNull(.Fields("sg_situacao_eq_transformador").Value), "", .Fields("sg_situacao_eq_transformador").Value)
                                EqTransformador_DsSituacao = IIf(IsDBNull(.Fields("ds_situacao_eq_transformador").Value), "", .Fields("ds_situacao_eq_transformador").Value)
                                EqTransformador_IdPosicao = IIf(IsDBNull(.Fields("id_posicao_eq_transformador").Value), 0, .Fields("id_posicao_eq_transformador").Value)
                                EqTransformador_SgPosicao = IIf(IsDBNull(.Fields("sg_posicao_eq_transformador").Value), "", .Fields("sg_posicao_eq_transformador").Value)
                                EqTransformador_DsPosicao = IIf(IsDBNull(.Fields("ds_posicao_eq_transformador").Value), "", .Fields("ds_posicao_eq_transformador").Value)
                                EqTransformador_IdProprietario = IIf(IsDBNull(.Fields("id_proprietario").Value), 0, .Fields("id_proprietario").Value)
                                EqTransformador_SgProprietario = IIf(IsDBNull(.Fields("sg_proprietario").Value), "", .Fields("sg_proprietario").Value)
                                EqTransformador_DsProprietario = IIf(IsDBNull(.Fields("ds_proprietario").Value), "", .Fields("ds_proprietario").Value)
                                EqTransformador_IdTpoPotAparente = IIf(IsDBNull(.Fields("id_tipo_potencia_aparente").Value), 0, .Fields("id_tipo_potencia_aparente").Value)
                                ' The value is kept as a Double and later written with the decimal
                                ' setter, unlike the ids, which go through the id setter.
                                EqTransformador_VlTpoPotAparente = IIf(IsDBNull(.Fields("vl_tipo_potencia_aparente").Value), 0, .Fields("vl_tipo_potencia_aparente").Value)
                                EqTransformador_DsTpoPotAparente = IIf(IsDBNull(.Fields("ds_tipo_potencia_aparente").Value), "", .Fields("ds_tipo_potencia_aparente").Value)
                                EqTransformador_IdTpoTransf = IIf(IsDBNull(.Fields("id_tipo_transformador").Value), 0, .Fields("id_tipo_transformador").Value)
                                EqTransformador_SgTpoTransf = IIf(IsDBNull(.Fields("sg_tipo_transformador").Value), "", .Fields("sg_tipo_transformador").Value)
                                EqTransformador_DsTpoTransf = IIf(IsDBNull(.Fields("ds_tipo_transformador").Value), "", .Fields("ds_tipo_transformador").Value)
                                EqTransformador_IdTpoFasePolo = IIf(IsDBNull(.Fields("id_tipo_fases_polos").Value), 0, .Fields("id_tipo_fases_polos").Value)
                                EqTransformador_SgTpoFasePolo = IIf(IsDBNull(.Fields("sg_tipo_fases_polos").Value), "", .Fields("sg_tipo_fases_polos").Value)
                                EqTransformador_DsTpoFasePolo = IIf(IsDBNull(.Fields("ds_tipo_fases_polos").Value), "", .Fields("ds_tipo_fases_polos").Value)
                                EqTransformador_IdMaterial = IIf(IsDBNull(.Fields("id_material_almox").Value), 0, .Fields("id_material_almox").Value)
                                EqTransformador_DsMaterial = IIf(IsDBNull(.Fields("ds_material_almox").Value), "", .Fields("ds_material_almox").Value)
                                ' A row counts as found even if every column except the id was
                                ' NULL; in that case True is returned although the guards below
                                ' write nothing.
                                Retorno = True
                            End If
                            ' The recordset is closed only when it was open; the reference itself
                            ' is released in the Finally block.
                            .Close()
                        End If
                    End With
                End If

                'Set_Text_Ds_Eq_Transformador
                If EqTransformador_Ds.Trim.Length > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Eq_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_Ds)
                'Set_Text_Nr_Serie
                If EqTransformador_NrSerie.Trim.Length > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Nr_Serie" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_NrSerie)
                'Set_Text_Dt_Instalacao
                If IsDate(EqTransformador_Dt_Instalacao) Then
                    ' IsDate on a Date variable is always True, so this comparison does the real
                    ' filtering: the 1900 sentinel and Date.MinValue both fail it. Using .Date
                    ' ignores the time part. Example: an installation date of 7 March 2015 14:30
                    ' passes and is written as "07/03/2015", while a NULL date is skipped and the
                    ' control keeps its old text.
                    If CDate(EqTransformador_Dt_Instalacao.Date) > CDate("01/01/1900") Then _
                                            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Instalacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(EqTransformador_Dt_Instalacao, "dd/MM/yyyy"))
                End If
                'Set_Text_Dt_Retirado
                If IsDate(EqTransformador_Dt_Retirado) Then
                    ' The removal date follows the same rule as the installation date: only dates
                    ' after 01/01/1900 are written, formatted day-first.
                    If CDate(EqTransformador_Dt_Retirado.Date) > CDate("01/01/1900") Then _
                                            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Retirado" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(EqTransformador_Dt_Retirado, "dd/MM/yyyy"))
                End If
                'Set_Id_Regiao
                If EqTransformador_IdRegiao > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_IdRegiao)
                'Set_Text_Sg_Regiao
                If EqTransformador_IdRegiao > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_SgRegiao)
                'Set_Text_Ds_Regiao
                If EqTransformador_IdRegiao > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_DsRegiao)
                'Set_Id_Situacao
                If EqTransformador_IdSituacao > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Situacao_Eq_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_IdSituacao)
                'Set_Text_Sg_Situacao
                If EqTransformador_IdSituacao > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Situacao_Eq_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_SgSituacao)
                'Set_Text_Ds_Situacao
                If EqTransformador_IdSituacao > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Situacao_Eq_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_DsSituacao)

                'Set_Id_Posicao
                If EqTransformador_IdPosicao > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Posicao_Eq_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_IdPosicao)
                'Set_Text_Sg_Posicao
                If EqTransformador_IdPosicao > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Posicao_Eq_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_SgPosicao)
                'Set_Text_Ds_Posicao
                If EqTransformador_IdPosicao > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Posicao_Eq_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_DsPosicao)
                'Set_Id_Proprietario
                If EqTransformador_IdProprietario > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Proprietario" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_IdProprietario)
                'Set_Text_Sg_Proprietario
                If EqTransformador_IdProprietario > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Proprietario" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_SgProprietario)
                'Set_Text_Ds_Proprietario
                If EqTransformador_IdProprietario > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Proprietario" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_DsProprietario)
                'Set_Id_Tipo_Potencia_Aparente
                If EqTransformador_IdTpoPotAparente > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Potencia_Aparente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_IdTpoPotAparente)
                'Set_Value_Vl_Tipo_Potencia_Aparente
                If EqTransformador_IdTpoPotAparente > 0 Then Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Tipo_Potencia_Aparente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_VlTpoPotAparente)
                'Set_Text_Ds_Tipo_Potencia_Aparente
                If EqTransformador_IdTpoPotAparente > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Potencia_Aparente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_DsTpoPotAparente)
                'Set_Id_Tipo_Transformador
                If EqTransformador_IdTpoTransf > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_IdTpoTransf)
                'Set_Text_Sg_Tipo_Transformador
                If EqTransformador_IdTpoTransf > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_SgTpoTransf)
                'Set_Text_Ds_Tipo_Transformador
                If EqTransformador_IdTpoTransf > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Transformador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_DsTpoTransf)
                'Set_Id_Tipo_Fases_Polos
                If EqTransformador_IdTpoFasePolo > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fases_Polos" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_IdTpoFasePolo)
                'Set_Text_Sg_Tipo_Fases_Polos
                If EqTransformador_IdTpoFasePolo > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Fases_Polos" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_SgTpoFasePolo)
                'Set_Text_Ds_Tipo_Fases_Polos
                If EqTransformador_IdTpoFasePolo > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Fases_Polos" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_DsTpoFasePolo)
                'Set_Id_Material_Almox
                If EqTransformador_IdMaterial > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_IdMaterial)
                'Set_Text_Ds_Material_Almox
                If EqTransformador_IdMaterial > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), EqTransformador_DsMaterial)

            End If

            ' The result is assigned through the function name, so this line marks the only
            ' successful exit, and the value is True only when a row was read above.
            Set_Dmv_Eq_Transformer = Retorno

        Catch ex As Exception
            ' The shared ADODB connection is inspected so that a database-side error can be
            ' reported instead of the generic .NET exception text.
            Dim _Connection As Connection
            _Connection = Clas_MySQL.Adodb_Connection
            ' When the connection holds errors, the last entry of its Errors collection is shown;
            ' otherwise the exception's own message is used. Either way the box uses the
            ' application's default caption and an error icon.
            If _Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & _Connection.Errors.Item(_Connection.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Only this local reference is dropped; the shared connection held by Clas_MySQL is
            ' neither closed nor reset.
            _Connection = Nothing
            ' Any exception forces False, even if the record had already been read and Retorno was
            ' True before a later form update failed.
            Set_Dmv_Eq_Transformer = False
        Finally
            ' Runs on every path, so the recordset reference is released whether the query
            ' succeeded, found nothing, or threw an exception.
            Rs_Query = Nothing
        End Try
    End Function


End Module
