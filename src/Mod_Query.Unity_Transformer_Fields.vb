' Loads one transformer unit row from a database view by its id and copies the values into named
' text fields on a form. The single method builds a SELECT over the view, runs it through
' Clas_MySQL.Query_Consult and reads the first row into local variables, using 0 or "" for each
' NULL column. It then closes the recordset and writes each group of fields (id, abbreviation or
' value, description) to the form only when that group's id is positive. Any exception is reported
' in a message box, and the recordset reference is released in every case.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Sections"

#Region "Query Class Unity Transformer"

    ''' <summary>
    ''' Fills the form's transformer-related fields from the view row whose id equals
    ''' Id_Unity_Transformer. Controls are addressed by name through Clas_Objetos setters, so
    ''' Form_Owner must contain text fields with the exact names used below. When a group is
    ''' skipped, its fields are left untouched rather than cleared. For example, a row with NULL
    ''' id_regiao leaves the region fields showing whatever they held before the call.
    ''' </summary>
    Public Sub Set_Fields_Unity_Transformer(ByVal Form_Owner As Windows.Forms.Form, ByVal Id_Unity_Transformer As Double)

        'Variables
        Dim Val_Default_UN_Id As Double = 0D
        ' Together with Val_Default_UN_Id, this holds the unit's own id, instalacao and descricao
        ' columns. These three values are written to the form only when the id read back from the
        ' row is above zero.
        Dim Val_Default_UN_In As String = String.Empty
        Dim Val_Default_UN_Ds As String = String.Empty

        ' Each following group holds a related record as an id, an abbreviation (Sg) and a
        ' description (Ds). The id doubles as the group's presence flag: it starts at 0 and stays
        ' 0 when the column is NULL or no row is found, and a 0 id suppresses all three form
        ' writes for that group.
        Dim Val_Default_RG_Id As Double = 0D
        Dim Val_Default_RG_Sg As String = String.Empty
        Dim Val_Default_RG_Ds As String = String.Empty

        ' Owner group, read from the id_proprietario, sg_proprietario and ds_proprietario columns.
        Dim Val_Default_OR_Id As Double = 0D
        Dim Val_Default_OR_Sg As String = String.Empty
        Dim Val_Default_OR_Ds As String = String.Empty

        ' Distributor group, read from the *_distribuidora columns.
        Dim Val_Default_DI_Id As Double = 0D
        Dim Val_Default_DI_Sg As String = String.Empty
        Dim Val_Default_DI_Ds As String = String.Empty

        ' Read from the *_conjunto_eletrico columns.
        Dim Val_Default_CJ_Id As Double = 0D
        Dim Val_Default_CJ_Sg As String = String.Empty
        Dim Val_Default_CJ_Ds As String = String.Empty

        ' Substation group, read from the *_subestacao columns.
        Dim Val_Default_SE_Id As Double = 0D
        Dim Val_Default_SE_Sg As String = String.Empty
        Dim Val_Default_SE_Ds As String = String.Empty

        ' Read from the *_alimentador columns.
        Dim Val_Default_AL_Id As Double = 0D
        Dim Val_Default_AL_Sg As String = String.Empty
        Dim Val_Default_AL_Ds As String = String.Empty

        ' Despite being declared here, the TT group maps to the tertiary connection-phase columns
        ' (*_tipo_fase_conexao_terciaria) and is read and written last. Keep this mapping in mind
        ' when adding groups.
        Dim Val_Default_TT_Id As Double = 0D
        Dim Val_Default_TT_Sg As String = String.Empty
        Dim Val_Default_TT_Ds As String = String.Empty

        ' Read from the *_tipo_ligacao_interna_transformador columns.
        Dim Val_Default_TL_Id As Double = 0D
        Dim Val_Default_TL_Sg As String = String.Empty
        Dim Val_Default_TL_Ds As String = String.Empty

        ' This group differs from the others: it carries a numeric value
        ' (vl_tipo_potencia_aparente) instead of an abbreviation. That value is sent to the form
        ' through the decimal setter rather than the string setter.
        Dim Val_Default_TP_Id As Double = 0D
        Dim Val_Default_TP_Vl As Double = 0D
        Dim Val_Default_TP_Ds As String = String.Empty


        ' TC maps to the transformer type columns (*_tipo_transformador), not to a connection
        ' phase.
        Dim Val_Default_TC_Id As Double = 0D
        Dim Val_Default_TC_Sg As String = String.Empty
        Dim Val_Default_TC_Ds As String = String.Empty

        ' TR maps to the primary connection-phase columns and TS to the secondary ones.
        Dim Val_Default_TR_Id As Double = 0D
        Dim Val_Default_TR_Sg As String = String.Empty
        Dim Val_Default_TR_Ds As String = String.Empty

        Dim Val_Default_TS_Id As Double = 0D
        Dim Val_Default_TS_Sg As String = String.Empty
        Dim Val_Default_TS_Ds As String = String.Empty

        'Values Default
        Dim SQL As String = "", Rst As New ADODB.Recordset
        ' The query wraps every identifier in backticks (Chr(96)). The database and view names
        ' have any backticks stripped first and are then rewrapped, so a configured name that is
        ' already quoted still ends up with exactly one pair. The id is appended with CStr, so an
        ' id of 42 produces WHERE `id` = 42. The query is run only once, and the form writes
        ' happen only after the recordset has been read.
        Try
            'Get Values in Data Base
            SQL = "SELECT " & Chr(96) & "id" & Chr(96) & ", " & Chr(96) & "instalacao" & Chr(96) & ", " & Chr(96) & "descricao" & Chr(96) &
                  ", " & Chr(96) & "vl_tap_atual" & Chr(96) & ", " & Chr(96) & "qt_fases" & Chr(96) & ", " & Chr(96) & "x1" & Chr(96) & ", " & Chr(96) & "x2" & Chr(96) & ", " & Chr(96) & "x3" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_regiao" & Chr(96) & ", " & Chr(96) & "sg_regiao" & Chr(96) & ", " & Chr(96) & "ds_regiao" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_proprietario" & Chr(96) & ", " & Chr(96) & "sg_proprietario" & Chr(96) & ", " & Chr(96) & "ds_proprietario" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_distribuidora" & Chr(96) & ", " & Chr(96) & "sg_distribuidora" & Chr(96) & ", " & Chr(96) & "ds_distribuidora" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_conjunto_eletrico" & Chr(96) & ", " & Chr(96) & "sg_conjunto_eletrico" & Chr(96) & ", " & Chr(96) & "ds_conjunto_eletrico" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_subestacao" & Chr(96) & ", " & Chr(96) & "sg_subestacao" & Chr(96) & ", " & Chr(96) & "ds_subestacao" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_alimentador" & Chr(96) & ", " & Chr(96) & "sg_alimentador" & Chr(96) & ", " & Chr(96) & "ds_alimentador" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_tipo_transformador" & Chr(96) & ", " & Chr(96) & "sg_tipo_transformador" & Chr(96) & ", " & Chr(96) & "ds_tipo_transformador" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_tipo_ligacao_interna_transformador" & Chr(96) & ", " & Chr(96) & "sg_tipo_ligacao_interna_transformador" & Chr(96) & ", " & Chr(96) & "ds_tipo_ligacao_interna_transformador" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_tipo_potencia_aparente" & Chr(96) & ", " & Chr(96) & "vl_tipo_potencia_aparente" & Chr(96) & ", " & Chr(96) & "ds_tipo_potencia_aparente" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_tipo_fase_conexao_primaria" & Chr(96) & ", " & Chr(96) & "sg_tipo_fase_conexao_primaria" & Chr(96) & ", " & Chr(96) & "ds_tipo_fase_conexao_primaria" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_tipo_fase_conexao_secundaria" & Chr(96) & ", " & Chr(96) & "sg_tipo_fase_conexao_secundaria" & Chr(96) & ", " & Chr(96) & "ds_tipo_fase_conexao_secundaria" & Chr(96) &
                  vbCrLf & ", " & Chr(96) & "id_tipo_fase_conexao_terciaria" & Chr(96) & ", " & Chr(96) & "sg_tipo_fase_conexao_terciaria" & Chr(96) & ", " & Chr(96) & "ds_tipo_fase_conexao_terciaria" & Chr(96) &
                  vbCrLf & " FROM " & Chr(96) & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & Chr(96) & "." & Chr(96) & Clas_Objetos.CO_View_Un_Transformador.Replace("`", "") & Chr(96) &
                  vbCrLf & " WHERE `id` = " & CStr(Id_Unity_Transformer)

            'Executa a consulta no banco de dados.
            If Clas_MySQL.Query_Consult(SQL, Rst, True, True) Then
                ' Query_Consult reports success through its Boolean result. When it returns False,
                ' no row is read, every group id stays 0, and the form is left unchanged.
                With Rst
                    ' Only an open recordset is read and closed. A recordset in any other state
                    ' skips both steps.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        ' Only the current (first) row is read. Because the WHERE clause filters
                        ' on id, at most one matching row is expected. An empty result leaves
                        ' every local at its default.
                        If .RecordCount > 0 Then
                            ' IIf substitutes 0 for DBNull before conversion, which matters
                            ' because CDbl applied to DBNull would throw. IIf evaluates both
                            ' branches, but reading .Value of a NULL column returns DBNull without
                            ' raising, so the substitution is sufficient.
                            Val_Default_UN_Id = CDbl(IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value))
                            Val_Default_UN_In = CStr(IIf(IsDBNull(.Fields("instalacao").Value), "", .Fields("instalacao").Value))
                            Val_Default_UN_Ds = CStr(IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value))

                            ' Each group's id, abbreviation and description are read in the same
                            ' pattern. A NULL id becomes 0 and disables that group's form writes
                            ' even if its text columns hold data.
                            Val_Default_RG_Id = CDbl(IIf(IsDBNull(.Fields("id_regiao").Value), 0, .Fields("id_regiao").Value))
                            Val_Default_RG_Sg = CStr(IIf(IsDBNull(.Fields("sg_regiao").Value), "", .Fields("sg_regiao").Value))
                            Val_Default_RG_Ds = CStr(IIf(IsDBNull(.Fields("ds_regiao").Value), "", .Fields("ds_regiao").Value))

                            Val_Default_OR_Id = CDbl(IIf(IsDBNull(.Fields("id_proprietario").Value), 0, .Fields("id_proprietario").Value))
                            Val_Default_OR_Sg = CStr(IIf(IsDBNull(.Fields("sg_proprietario").Value), "", .Fields("sg_proprietario").Value))
                            Val_Default_OR_Ds = CStr(IIf(IsDBNull(.Fields("ds_proprietario").Value), "", .Fields("ds_proprietario").Value))

                            Val_Default_DI_Id = CDbl(IIf(IsDBNull(.Fields("id_distribuidora").Value), 0, .Fields("id_distribuidora").Value))
                            Val_Default_DI_Sg = CStr(IIf(IsDBNull(.Fields("sg_distribuidora").Value), "", .Fields("sg_distribuidora").Value))
                            Val_Default_DI_Ds = CStr(IIf(IsDBNull(.Fields("ds_distribuidora").Value), "", .Fields("ds_distribuidora").Value))

                            Val_Default_CJ_Id = CDbl(IIf(IsDBNull(.Fields("id_conjunto_eletrico").Value), 0, .Fields("id_conjunto_eletrico").Value))
                            Val_Default_CJ_Sg = CStr(IIf(IsDBNull(.Fields("sg_conjunto_eletrico").Value), "", .Fields("sg_conjunto_eletrico").Value))
                            Val_Default_CJ_Ds = CStr(IIf(IsDBNull(.Fields("ds_conjunto_eletrico").Value), "", .Fields("ds_conjunto_eletrico").Value))

                            Val_Default_SE_Id = CDbl(IIf(IsDBNull(.Fields("id_subestacao").Value), 0, .Fields("id_subestacao").Value))
                            Val_Default_SE_Sg = CStr(IIf(IsDBNull(.Fields("sg_subestacao").Value), "", .Fields("sg_subestacao").Value))
                            Val_Default_SE_Ds = CStr(IIf(IsDBNull(.Fields("ds_subestacao").Value), "", .Fields("ds_subestacao").Value))

                            Val_Default_AL_Id = CDbl(IIf(IsDBNull(.Fields("id_alimentador").Value), 0, .Fields("id_alimentador").Value))
                            Val_Default_AL_Sg = CStr(IIf(IsDBNull(.Fields("sg_alimentador").Value), "", .Fields("sg_alimentador").Value))
                            Val_Default_AL_Ds = CStr(IIf(IsDBNull(.Fields("ds_alimentador").Value), "", .Fields("ds_alimentador").Value))

                            ' The remaining groups are read in the order TC, TL, TP, TR, TS, TT.
                            ' This differs from the declaration order of the variables but matches
                            ' the order of the writes below.
                            Val_Default_TC_Id = CDbl(IIf(IsDBNull(.Fields("id_tipo_transformador").Value), 0, .Fields("id_tipo_transformador").Value))
                            Val_Default_TC_Sg = CStr(IIf(IsDBNull(.Fields("sg_tipo_transformador").Value), "", .Fields("sg_tipo_transformador").Value))
                            Val_Default_TC_Ds = CStr(IIf(IsDBNull(.Fields("ds_tipo_transformador").Value), "", .Fields("ds_tipo_transformador").Value))

                            Val_Default_TL_Id = CDbl(IIf(IsDBNull(.Fields("id_tipo_ligacao_interna_transformador").Value), 0, .Fields("id_tipo_ligacao_interna_transformador").Value))
                            Val_Default_TL_Sg = CStr(IIf(IsDBNull(.Fields("sg_tipo_ligacao_interna_transformador").Value), "", .Fields("sg_tipo_ligacao_interna_transformador").Value))
                            Val_Default_TL_Ds = CStr(IIf(IsDBNull(.Fields("ds_tipo_ligacao_interna_transformador").Value), "", .Fields("ds_tipo_ligacao_interna_transformador").Value))

                            Val_Default_TP_Id = CDbl(IIf(IsDBNull(.Fields("id_tipo_potencia_aparente").Value), 0, .Fields("id_tipo_potencia_aparente").Value))
                            ' A NULL power value becomes 0. It is still written to the form
                            ' whenever the TP id is positive, so the field can show 0 for a valid
                            ' type that has no value.
                            Val_Default_TP_Vl = CDbl(IIf(IsDBNull(.Fields("vl_tipo_potencia_aparente").Value), 0, .Fields("vl_tipo_potencia_aparente").Value))
                            Val_Default_TP_Ds = CStr(IIf(IsDBNull(.Fields("ds_tipo_potencia_aparente").Value), "", .Fields("ds_tipo_potencia_aparente").Value))

                            Val_Default_TR_Id = CDbl(IIf(IsDBNull(.Fields("id_tipo_fase_conexao_primaria").Value), 0, .Fields("id_tipo_fase_conexao_primaria").Value))
                            Val_Default_TR_Sg = CStr(IIf(IsDBNull(.Fields("sg_tipo_fase_conexao_primaria").Value), "", .Fields("sg_tipo_fase_conexao_primaria").Value))
                            Val_Default_TR_Ds = CStr(IIf(IsDBNull(.Fields("ds_tipo_fase_conexao_primaria").Value), "", .Fields("ds_tipo_fase_conexao_primaria").Value))

                            Val_Default_TS_Id = CDbl(IIf(IsDBNull(.Fields("id_tipo_fase_conexao_secundaria").Value), 0, .Fields("id_tipo_fase_conexao_secundaria").Value))
                            Val_Default_TS_Sg = CStr(IIf(IsDBNull(.Fields("sg_tipo_fase_conexao_secundaria").Value), "", .Fields("sg_tipo_fase_conexao_secundaria").Value))
                            Val_Default_TS_Ds = CStr(IIf(IsDBNull(.Fields("ds_tipo_fase_conexao_secundaria").Value), "", .Fields("ds_tipo_fase_conexao_secundaria").Value))

                            Val_Default_TT_Id = CDbl(IIf(IsDBNull(.Fields("id_tipo_fase_conexao_terciaria").Value), 0, .Fields("id_tipo_fase_conexao_terciaria").Value))
                            Val_Default_TT_Sg = CStr(IIf(IsDBNull(.Fields("sg_tipo_fase_conexao_terciaria").Value), "", .Fields("sg_tipo_fase_conexao_terciaria").Value))
                            Val_Default_TT_Ds = CStr(IIf(IsDBNull(.Fields("ds_tipo_fase_conexao_terciaria").Value), "", .Fields("ds_tipo_fase_conexao_terciaria").Value))
                        End If
                        ' The recordset is closed right after reading, before any form update. The
                        ' form setters therefore work only on the local copies.
                        .Close()
                    End If
                End With
            End If
            'Values Default
            If Val_Default_UN_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Un_Transformador", Val_Default_UN_Id)
            ' The unit's installation and description strings are gated on the unit id, not on
            ' their own content. A valid id with a NULL descricao writes "" and overwrites the
            ' field.
            If Val_Default_UN_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_In_Un_Transformador", Val_Default_UN_In)
            If Val_Default_UN_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Un_Transformador", Val_Default_UN_Ds)

            ' Every related group follows the same rule: its id, abbreviation and description are
            ' all written when the group id is above 0, and none of them is written otherwise.
            ' Example: id_subestacao = 7 writes all three substation fields, while NULL gives 0
            ' and writes none.
            If Val_Default_RG_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Regiao", Val_Default_RG_Id)
            If Val_Default_RG_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Regiao", Val_Default_RG_Sg)
            If Val_Default_RG_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Regiao", Val_Default_RG_Ds)

            If Val_Default_OR_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Proprietario", Val_Default_OR_Id)
            If Val_Default_OR_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Proprietario", Val_Default_OR_Sg)
            If Val_Default_OR_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Proprietario", Val_Default_OR_Ds)

            If Val_Default_DI_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Distribuidora", Val_Default_DI_Id)
            If Val_Default_DI_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Distribuidora", Val_Default_DI_Sg)
            If Val_Default_DI_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Distribuidora", Val_Default_DI_Ds)

            If Val_Default_CJ_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Conjunto_Eletrico", Val_Default_CJ_Id)
            If Val_Default_CJ_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Conjunto_Eletrico", Val_Default_CJ_Sg)
            If Val_Default_CJ_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Conjunto_Eletrico", Val_Default_CJ_Ds)

            If Val_Default_SE_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Subestacao", Val_Default_SE_Id)
            If Val_Default_SE_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Subestacao", Val_Default_SE_Sg)
            If Val_Default_SE_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Subestacao", Val_Default_SE_Ds)

            If Val_Default_AL_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Alimentador", Val_Default_AL_Id)
            If Val_Default_AL_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Alimentador", Val_Default_AL_Sg)
            If Val_Default_AL_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Alimentador", Val_Default_AL_Ds)

            ' Field names must match the form's control names exactly. Renaming a control without
            ' updating the string here means this group no longer reaches the form.
            If Val_Default_TC_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Transformador", Val_Default_TC_Id)
            If Val_Default_TC_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Transformador", Val_Default_TC_Sg)
            If Val_Default_TC_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Transformador", Val_Default_TC_Ds)

            If Val_Default_TL_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Ligacao_Interna_Transformador", Val_Default_TL_Id)
            If Val_Default_TL_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Ligacao_Interna_Transformador", Val_Default_TL_Sg)
            If Val_Default_TL_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Ligacao_Interna_Transformador", Val_Default_TL_Ds)

            If Val_Default_TP_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Potencia_Aparente", Val_Default_TP_Id)
            ' The apparent-power value goes through Set_Value_Field_Value_Decimal, while the other
            ' non-id values in this method go through the string setter.
            If Val_Default_TP_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Tipo_Potencia_Aparente", Val_Default_TP_Vl)
            If Val_Default_TP_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Potencia_Aparente", Val_Default_TP_Ds)

            ' The phase groups are written primary (TR), secondary (TS), then tertiary (TT), each
            ' keyed on its own id.
            If Val_Default_TR_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fase_Conexao_Primaria", Val_Default_TR_Id)
            If Val_Default_TR_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Fase_Conexao_Primaria", Val_Default_TR_Sg)
            If Val_Default_TR_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Fase_Conexao_Primaria", Val_Default_TR_Ds)

            If Val_Default_TS_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fase_Conexao_Secundaria", Val_Default_TS_Id)
            If Val_Default_TS_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Fase_Conexao_Secundaria", Val_Default_TS_Sg)
            If Val_Default_TS_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Fase_Conexao_Secundaria", Val_Default_TS_Ds)

            If Val_Default_TT_Id > 0 Then Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fase_Conexao_Terciaria", Val_Default_TT_Id)
            If Val_Default_TT_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Fase_Conexao_Terciaria", Val_Default_TT_Sg)
            If Val_Default_TT_Id > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Fase_Conexao_Terciaria", Val_Default_TT_Ds)
        Catch Ex As Exception
            ' When the ADODB connection holds errors, the message shows the description of the
            ' last entry in that collection instead of the .NET exception text. Otherwise
            ' Ex.Message is shown. Both use the system caption from Clas_Main.
            If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Clas_MySQL.Adodb_Connection.Errors(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & Ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Finally
            ' This runs on success and on failure alike, dropping the recordset reference. The
            ' recordset itself is closed only on the open-state path above.
            Rst = Nothing
        End Try
    End Sub

#End Region

#End Region

End Module
