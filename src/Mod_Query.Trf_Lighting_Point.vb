' Builds and runs MySQL UPDATE statements that move records from one notable point to another, all
' as multi-table updates in the schema named by Clas_Main.Integracao.BD_Falcon. Three functions
' only return SQL text. That text repoints lighting point, call extension or consumer unit rows
' from an old notable point id to a new one, copying the new point's id, sigla and descricao from
' the notable point table into the matching _dlo row. Trf_Notable_Point_Lighting_Point instead
' moves a single lighting point. It reads current and replacement values with
' Get_Value_Field_Table, then builds and executes one UPDATE on Clas_MySQL.Adodb_Connection and
' returns success as a Boolean. Backticks are stripped from every schema and table name before it
' is wrapped in backticks again.
Imports ADODB
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Ponto Notável"

#Region "Ponto de Iluminação"

    ''' <summary>
    ''' Returns an UPDATE joining the lighting point table (t1), its _del and _dlo companions (t2,
    ''' t3) and the notable point table (t4). A row changes only when the same id exists in t1, t2
    ''' and t3 and its t3 notable point column equals Id_Notable_Point_Old. The new values come from
    ''' the t4 row whose id is Id_Notable_Point_New, so an unknown new id makes the join empty and
    ''' nothing changes. The parameter order here is new then old.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Ligthing_Point(ByVal Id_Notable_Point_New As Double, _
                                                               ByVal Id_Notable_Point_Old As Double) As String

        ' Set_User_Table_Name is called for t1, t2 and t3 but not for t4, so the notable point row
        ' that supplies the values gets no such assignment.
        Get_Query_Trf_Notable_Point_Ligthing_Point = _
            "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Iluminacao.Replace("`", "") & "` `t1`, " & vbNewLine & _
            Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Iluminacao.Replace("`", "") & "_del` `t2`, " & vbNewLine & _
            Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Iluminacao.Replace("`", "") & "_dlo` `t3`, " & vbNewLine & _
            Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t4` SET " & vbNewLine & _
            Space(5) & "  `t3`.`id_ponto_notavel` = `t4`.`id`" & vbNewLine & _
            Space(5) & ", `t3`.`sg_ponto_notavel` = `t4`.`sigla`" & vbNewLine & _
            Space(5) & ", `t3`.`ds_ponto_notavel` = `t4`.`descricao`" & vbNewLine & _
            Space(5) & Set_User_Table_Name("", "`t1`") & vbNewLine & _
            Space(5) & Set_User_Table_Name("", "`t2`") & vbNewLine & _
            Space(5) & Set_User_Table_Name("", "`t3`") & vbNewLine & _
            Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbNewLine & _
            Space(3) & "AND `t3`.`id` = `t1`.`id`" & vbNewLine & _
            Space(3) & "AND `t3`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbNewLine & _
            Space(3) & "AND `t4`.`id` = " & Id_Notable_Point_New & ";"

    End Function

#End Region

#Region "Rámal de Ligação"

    ''' <summary>
    ''' Returns two UPDATE statements joined by a semicolon and newline, one per notable point slot
    ''' of a call extension. The first repoints rows whose _1 column holds the old id, and the
    ''' second repoints rows whose _2 column does. A row holding the old id in both slots is changed
    ''' by both statements; for example, old 4 in _1 and _2 with new 9 ends with 9 in both. Only the
    ''' base table (t1) and its _dlo table (t2) are joined, with no _del table, unlike the lighting
    ''' point query.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Call_Extension(ByVal Id_Notable_Point_New As Double, _
                                                               ByVal Id_Notable_Point_Old As Double) As String

        ' The two statements differ only in the _1 and _2 suffixes of the assigned columns and of
        ' the filter column, so they must be kept in step when either is edited.
        Get_Query_Trf_Notable_Point_Call_Extension = _
            "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ramal_Ligacao.Replace("`", "") & "` `t1`, " & vbNewLine & _
            Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ramal_Ligacao.Replace("`", "") & "_dlo` `t2`, " & vbNewLine & _
            Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t3` SET " & vbNewLine & _
            Space(5) & "  `t2`.`id_ponto_notavel_1` = `t3`.`id`" & vbNewLine & _
            Space(5) & ", `t2`.`sg_ponto_notavel_1` = `t3`.`sigla`" & vbNewLine & _
            Space(5) & ", `t2`.`ds_ponto_notavel_1` = `t3`.`descricao`" & vbNewLine & _
            Space(5) & Set_User_Table_Name("", "`t1`") & vbNewLine & _
            Space(5) & Set_User_Table_Name("", "`t2`") & vbNewLine & _
            Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbNewLine & _
            Space(3) & "AND `t2`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_1.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbNewLine & _
            Space(3) & "AND `t3`.`id` = " & Id_Notable_Point_New & ";" & vbNewLine & _
            "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ramal_Ligacao.Replace("`", "") & "` `t1`, " & vbNewLine & _
            Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ramal_Ligacao.Replace("`", "") & "_dlo` `t2`, " & vbNewLine & _
            Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t3` SET " & vbNewLine & _
            Space(5) & "  `t2`.`id_ponto_notavel_2` = `t3`.`id`" & vbNewLine & _
            Space(5) & ", `t2`.`sg_ponto_notavel_2` = `t3`.`sigla`" & vbNewLine & _
            Space(5) & ", `t2`.`ds_ponto_notavel_2` = `t3`.`descricao`" & vbNewLine & _
            Space(5) & Set_User_Table_Name("", "`t1`") & vbNewLine & _
            Space(5) & Set_User_Table_Name("", "`t2`") & vbNewLine & _
            Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbNewLine & _
            Space(3) & "AND `t2`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel_2.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbNewLine & _
            Space(3) & "AND `t3`.`id` = " & Id_Notable_Point_New & ";"

    End Function

#End Region

#Region "Unidade Consumidora"

    ''' <summary>
    ''' Returns one UPDATE for consumer units, joining the base table (t1), its _dlo table (t2) and
    ''' the notable point table (t3). Like the call extension query it joins no _del table and
    ''' filters on the CO_Column_Id_Ponto_Notavel column of t2.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Unity_Consumer(ByVal Id_Notable_Point_New As Double, _
                                                               ByVal Id_Notable_Point_Old As Double) As String

        ' When both ids are equal the statement still matches rows and rewrites id, sigla and
        ' descricao from that same notable point.
        Get_Query_Trf_Notable_Point_Unity_Consumer = _
            "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "` `t1`, " & vbNewLine & _
            Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Consumidor.Replace("`", "") & "_dlo` `t2`, " & vbNewLine & _
            Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t3` SET " & vbNewLine & _
            Space(5) & "  `t2`.`id_ponto_notavel` = `t3`.`id`" & vbNewLine & _
            Space(5) & ", `t2`.`sg_ponto_notavel` = `t3`.`sigla`" & vbNewLine & _
            Space(5) & ", `t2`.`ds_ponto_notavel` = `t3`.`descricao`" & vbNewLine & _
            Space(5) & Set_User_Table_Name("", "`t1`") & vbNewLine & _
            Space(5) & Set_User_Table_Name("", "`t2`") & vbNewLine & _
            Space(1) & "WHERE `t2`.`id` = `t1`.`id`" & vbNewLine & _
            Space(3) & "AND `t2`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbNewLine & _
            Space(3) & "AND `t3`.`id` = " & Id_Notable_Point_New & ";"

    End Function

#End Region

#Region "Transferencia"

    ''' <summary>
    ''' Moves one lighting point from Id_Notable_Point_Old to Id_Notable_Point_New, optionally also
    ''' to another substation, feeder and transformer unit. The old id comes first here, the
    ''' opposite of the query builders above. A zero or negative Id_Substation, Id_Feeder or
    ''' Id_Unity_Transformer leaves that link unchanged. Returns True once the UPDATE executes, even
    ''' if no row matched, such as when the point is not currently on the old notable point. Returns
    ''' False after showing an error message.
    ''' </summary>
    Public Function Trf_Notable_Point_Lighting_Point(ByVal Id_Notable_Point_Old As Double, _
                                         ByVal Id_Notable_Point_New As Double, _
                                         ByVal Id_Lighting_Point As Double,
                                         ByVal Id_Substation As Double,
                                         ByVal Id_Feeder As Double, _
                                         ByVal Id_Unity_Transformer As Double) As Boolean

        Dim Qry As String = String.Empty
        Dim Sg_Notable_Point As String = String.Empty
        Dim Ds_Notable_Point As String = String.Empty
        Dim Sg_Subst As String = String.Empty
        Dim Ds_Subst As String = String.Empty

        Dim Sg_Feed As String = String.Empty
        Dim Ds_Feeder As String = String.Empty
        Dim In_TRfUn As String = String.Empty
        Dim Ds_TRfUn As String = String.Empty

        ' Coordinates of the new notable point: r_nox and r_noy are written to t1's f_nox and
        ' f_noy, while d_nox and d_noy go to the columns of the same name.
        Dim Rn_NoX As Double = 0.0
        Dim Rn_NoY As Double = 0.0
        Dim Dn_X As Double = 0.0
        Dim Dn_Y As Double = 0.0
        ' Current links of the lighting point, compared below with the requested ones.
        Dim Id_Subs As Double = 0
        Dim Id_Feed As Double = 0
        Dim id_TRfUn As Double = 0

        Try

            ' CDbl throws if a looked-up value is not numeric, which lands in the Catch and
            ' returns False before any update is attempted.
            Id_Subs = CDbl(Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Subestacao, Clas_Objetos.CO_View_Ponto_Iluminacao, "`id` = " & Id_Lighting_Point, 0, Clas_Main.Integracao.BD_Falcon, False, True))
            Id_Feed = CDbl(Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Alimentador, Clas_Objetos.CO_View_Ponto_Iluminacao, "`id` = " & Id_Lighting_Point, 0, Clas_Main.Integracao.BD_Falcon, False, True))
            id_TRfUn = CDbl(Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Un_Transformador, Clas_Objetos.CO_View_Ponto_Iluminacao, "`id` = " & Id_Lighting_Point, 0, Clas_Main.Integracao.BD_Falcon, False, True))

            ' A requested substation is applied only when positive and different from the current
            ' one. For example, requested 7 with current 5 loads the sigla and descricao of 7,
            ' while requested 5 with current 5, or requested 0, takes the Else branch.
            If Id_Substation > 0 AndAlso Not Id_Substation = Id_Subs Then
                Sg_Subst = Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Subestacao, "`id` = " & Id_Substation, "", Clas_Main.Integracao.BD_Falcon, False, True)
                Ds_Subst = Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Subestacao, "`id` = " & Id_Substation, "", Clas_Main.Integracao.BD_Falcon, False, True)
            Else
                ' Zeroing the parameter drops the substation assignments from the SET clause,
                ' because each of them is guarded by Id_Substation > 0.
                Id_Substation = 0
            End If

            ' Same rule for the feeder: it must be positive and differ from the current feeder, or
            ' it is reset to 0 and no feeder columns are written.
            If Id_Feeder > 0 AndAlso Not Id_Feeder = Id_Feed Then
                Sg_Feed = Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Alimentador, "`id` = " & Id_Feeder, "", Clas_Main.Integracao.BD_Falcon, False, True)
                Ds_Feeder = Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Alimentador, "`id` = " & Id_Feeder, "", Clas_Main.Integracao.BD_Falcon, False, True)
            Else
                Id_Feeder = 0
            End If

            ' Same rule for the transformer unit, except that its instalacao field is read in
            ' place of a sigla.
            If Id_Unity_Transformer > 0 AndAlso Not Id_Unity_Transformer = id_TRfUn Then
                In_TRfUn = Get_Value_Field_Table("`instalacao`", Clas_Objetos.CO_Table_Un_Transformador, "`id` = " & Id_Unity_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, True)
                Ds_TRfUn = Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Un_Transformador, "`id` = " & Id_Unity_Transformer, "", Clas_Main.Integracao.BD_Falcon, False, True)
            Else
                Id_Unity_Transformer = 0
            End If

            ' The new notable point's text and coordinates are read unconditionally because they
            ' are always written; these lookups pass False as the last argument where the earlier
            ' ones pass True.
            Sg_Notable_Point = Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, "", Clas_Main.Integracao.BD_Falcon, False, False)
            Ds_Notable_Point = Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, "", Clas_Main.Integracao.BD_Falcon, False, False)

            Rn_NoX = CDbl(Get_Value_Field_Table("`r_nox`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, 0, Clas_Main.Integracao.BD_Falcon, False, False))
            Rn_NoY = CDbl(Get_Value_Field_Table("`r_noy`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, 0, Clas_Main.Integracao.BD_Falcon, False, False))

            Dn_X = CDbl(Get_Value_Field_Table("`d_nox`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, 0, Clas_Main.Integracao.BD_Falcon, False, False))
            Dn_Y = CDbl(Get_Value_Field_Table("`d_noy`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_New, 0, Clas_Main.Integracao.BD_Falcon, False, False))

            ' Only the _dlo table (t3) receives link and text fields, and only the base table (t1)
            ' receives coordinates. The _del table (t2) is joined solely so the update requires
            ' the id in all three tables. The row is chosen by Id_Lighting_Point and must still
            ' reference Id_Notable_Point_Old in t3. Each optional assignment begins with a comma,
            ' so the SET list stays valid whether none, some or all groups are present.
            Qry = _
                "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Iluminacao.Replace("`", "") & "` `t1`, " & vbNewLine & _
                Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Iluminacao.Replace("`", "") & "_del` `t2`, " & vbNewLine & _
                Space(7) & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Iluminacao.Replace("`", "") & "_dlo` `t3` SET " & vbNewLine & _
                Space(5) & "  `t3`.`id_ponto_notavel` = " & Id_Notable_Point_New & vbNewLine & _
                Space(5) & ", `t3`.`sg_ponto_notavel` = " & Clas_Main.Set_String_MySql_Id(Id_Notable_Point_New, Sg_Notable_Point, False) & vbNewLine & _
                Space(5) & ", `t3`.`ds_ponto_notavel` = " & Clas_Main.Set_String_MySql_Id(Id_Notable_Point_New, Ds_Notable_Point, False) & vbNewLine & _
                Space(5) & ", `t1`.`f_nox` = " & Clas_Main.Set_Double_MySql(Rn_NoX) & vbNewLine & _
                Space(5) & ", `t1`.`f_noy` = " & Clas_Main.Set_Double_MySql(Rn_NoY) & vbNewLine & _
                Space(5) & ", `t1`.`d_nox` = " & Clas_Main.Set_Double_MySql(Dn_X) & vbNewLine & _
                Space(5) & ", `t1`.`d_noy` = " & Clas_Main.Set_Double_MySql(Dn_Y) & vbNewLine & _
                IIf(Id_Substation > 0, Space(5) & ", `t3`.`id_subestacao` = " & Id_Substation, "") & vbNewLine & _
                IIf(Id_Substation > 0, Space(5) & ", `t3`.`sg_subestacao` = " & Clas_Main.Set_String_MySql_Id(Id_Substation, Sg_Subst, False) & vbNewLine, "") & _
                IIf(Id_Substation > 0, Space(5) & ", `t3`.`ds_subestacao` = " & Clas_Main.Set_String_MySql_Id(Id_Substation, Ds_Subst, False) & vbNewLine, "") & _
                IIf(Id_Feeder > 0, Space(5) & ", `t3`.`id_alimentador` = " & Id_Feeder, "") & vbNewLine & _
                IIf(Id_Feeder > 0, Space(5) & ", `t3`.`sg_alimentador` = " & Clas_Main.Set_String_MySql_Id(Id_Feeder, Sg_Feed, False) & vbNewLine, "") & _
                IIf(Id_Feeder > 0, Space(5) & ", `t3`.`ds_alimentador` = " & Clas_Main.Set_String_MySql_Id(Id_Feeder, Ds_Feeder, False) & vbNewLine, "") & _
                IIf(Id_Unity_Transformer > 0, Space(5) & ", `t3`.`id_un_transformador` = " & Id_Unity_Transformer & vbNewLine, "") & _
                IIf(Id_Unity_Transformer > 0, Space(5) & ", `t3`.`in_un_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Unity_Transformer, In_TRfUn, False) & vbNewLine, "") & _
                IIf(Id_Unity_Transformer > 0, Space(5) & ", `t3`.`ds_un_transformador` = " & Clas_Main.Set_String_MySql_Id(Id_Unity_Transformer, Ds_TRfUn, False) & vbNewLine, "") & _
                Set_User_Table_Name("", "`t1`") & vbNewLine & _
                Set_User_Table_Name("", "`t3`") & vbNewLine & _
                " WHERE `t1`.`id` = `t3`.`id`" & vbNewLine & _
                " AND `t2`.`id` = `t3`.`id`" & vbNewLine & _
                " AND `t3`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & _
                " AND `t1`.`id` = " & Id_Lighting_Point

            ' Runs as one statement on the shared ADODB connection; any provider or driver error
            ' raises into the Catch below.
            Clas_MySQL.Adodb_Connection.Execute(Qry)

            Trf_Notable_Point_Lighting_Point = True

        Catch ex As Exception
            ' When the connection's Errors collection has entries, the last one's Description is
            ' shown as the provider's message. Otherwise the .NET exception message is used, as
            ' for a CDbl conversion failure.
            If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Clas_MySQL.Adodb_Connection.Errors.Item(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Callers receive False for any failure, after the user has already seen the message
            ' box.
            Trf_Notable_Point_Lighting_Point = False
        End Try

    End Function

#End Region

#End Region

End Module
