' Reads the completion date and commercial classification of one service order row from the `os`
' table in the BD_LinkCenter database. It writes the sequence and the "id - description" text into
' two named fields of the calling form, then returns the date. A second function reads `id` from
' the Clas_Objetos.CO_Table_Un_Transformador table where `instalacao` equals the given text. Both
' build SQL as text and use the shared Clas_MySQL connection and Clas_Main settings.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "DataMemory - View"

#Region "Get"

    ''' <summary>
    ''' Standard 
    ''' </summary>
    ''' <param name="Form_Owner">Form do formulário chamador</param>
    ''' <param name="Sequence_Os">Sequencia da OS principal</param>
    ''' <remarks>Retorna a data da última conclusão</remarks>
    Public Function Set_Dmv_Sub_Os_Comercial(ByVal Form_Owner As Form, ByVal Sequence_Os As Long) As Date

        ' The date defaults to Now, so a skipped query, an empty result or a null column still
        ' returns the current time.
        Dim data_conclusao As Date = Now
        Dim str_Classificacao As String = String.Empty
        Dim rst As New ADODB.Recordset

        Try

            '----------------------------------------------------------------
            'Dados Classificação  OS de Fechamento  --------------------------
            '----------------------------------------------------------------

            Dim Sql_os As String = String.Empty

            ' A sequence of zero or less skips both the query and the sequence field, so the form
            ' is left untouched and Now is returned.
            If Sequence_Os > 0 Then

                ' Backticks are removed from the configured database name before it is wrapped in
                ' backticks. Sequence_Os is a Long, so it is concatenated without quotes.
                Sql_os = "SELECT" &
                               " `sequencia_os`," &
                               " `id`," &
                               " `id_sub`," &
                               " `id_class_comercial`," &
                               " `descr_class_comercial`," &
                               " `data_conclusao`," &
                               " `status`," &
                               " `status_sub`" &
                          " FROM `" & Clas_Main.Integracao.BD_LinkCenter.Replace("`", "") & "`.`os`" &
                          " WHERE `sequencia_os` = " & Sequence_Os

                If Clas_MySQL.Query_Consult(Sql_os, rst, True, True) Then
                    With rst
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            ' Only the current row is read, so if several rows share the sequence,
                            ' the others are ignored.
                            If .RecordCount > 0 Then

                                ' Null id or description becomes an empty string. For example, id
                                ' 12 with a null description gives "12 - ".
                                data_conclusao = CDate(IIf(IsDBNull(.Fields("data_conclusao").Value), Now, .Fields("data_conclusao").Value))

                                '------------------------------------------------
                                'Busca Classificação Comercial ------------------
                                '------------------------------------------------
                                str_Classificacao = IIf(IsDBNull(.Fields("id_class_comercial").Value), "", .Fields("id_class_comercial").Value) & " - " &
                                         IIf(IsDBNull(.Fields("descr_class_comercial").Value), "", .Fields("descr_class_comercial").Value)
                                '------------------------------------------------
                                'Fim - Busca Classificação Comercial  ----------
                                '------------------------------------------------

                            End If
                            .Close()
                        End If
                    End With
                End If
            End If

            '----------------------------------------------------------------
            'Fim - Dados Classificação  OS de Fechamento  --------------------
            '----------------------------------------------------------------

            If Sequence_Os > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sequencia_Sub_Os", Sequence_Os)

            ' The text stays empty only when no row was read. A row with both columns null still
            ' gives " - ", which trims to "-" (length 1), so the field is written.
            If str_Classificacao.Trim.Length > 0 Then Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Class_Comercial_Sub", str_Classificacao)


            Return data_conclusao

        Catch ex As Exception
            ' The last ADODB connection error is shown in preference to the .NET message.
            ' Returning Now afterwards makes a failure look the same as a missing row to the
            ' caller.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            Return Now
        Finally
            rst = Nothing
        End Try

    End Function
#End Region

#End Region

#Region "Update"
    Public Function Get_Id_Un_Transformer_By_Installation(ByVal Installation As String) As Long
        ' The installation text is passed through Set_String_MySql before it is quoted. The lookup
        ' targets BD_Falcon, not the BD_LinkCenter database used above.
        Return Get_Value_Field_Table("`id`", Clas_Objetos.CO_Table_Un_Transformador, "`instalacao` = '" & Clas_Main.Set_String_MySql(Installation, True) & "'", 0, Clas_Main.Integracao.BD_Falcon, False, False)
    End Function

#End Region

End Module
