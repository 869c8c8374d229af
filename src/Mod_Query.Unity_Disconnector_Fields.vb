' Looks up switch and regulator unit ids by installation code, and fills a form's text boxes with
' one switch unit's details and its region, owner, distributor, electrical set, substation and
' feeder. The id lookups put the escaped installation text into a filter and pass it to
' Get_Value_Field_Table against the Falcon database. Set_Fields_Unity_Disconnector reads at most
' the first row of a view into locals, turning database nulls into 0 or an empty string, and
' closes the recordset. It then writes each group of three values to named controls only when that
' group's id is positive. Errors are reported in a message box and not rethrown. Option Strict Off
' is what lets the Object results of IIf and the lookups convert implicitly to Long, Double and
' String.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query

#Region "Un_Disconnector"

#Region "Unit Disconnector"

    ''' <summary>
    ''' Returns the id of the switch unit whose `instalacao` equals the given text. The text goes
    ''' through Set_String_MySql before it is placed between the single quotes of the filter.
    ''' </summary>
    Public Function Get_Id_Un_Disconnector_By_Installation(ByVal Installation As String) As Long
        '----------------------------------------------------------------------------------------------------------------------------------------
        Return Get_Value_Field_Table("`id`", CO_Table_Un_Seccionador,
                                     "`instalacao` = '" & Set_String_MySql(Installation, True) & "'",
                                     0, Integracao.BD_Falcon, False, False)
    End Function

    ''' <summary>
    ''' Fills the switch unit fields on Form_Owner for the given id. The id is concatenated straight
    ''' into the WHERE clause. When no row matches, every local id stays 0, so no control is written
    ''' and whatever the form already shows is left as it was.
    ''' </summary>
    Public Sub Set_Fields_Unity_Disconnector(ByVal Form_Owner As Form,
                                             ByVal Id_Unity_Disconnector As Double)
        '----------------------------------------------------------------------------------------------------------------------------------------
        Dim RecordSet As New Recordset
        Dim Strsql As String = ""
        ' Every id starts at 0 and every text at "". The guards further down depend on these
        ' starting values: an id that is never read, or that was null, keeps its group from
        ' reaching the form.
        Dim Id_Un_Seccionador As Double = 0
        Dim Instalacao As String = ""
        Dim Descricao As String = ""
        Dim Id_Regiao As Double = 0
        Dim Sg_Regiao As String = ""
        Dim Ds_Regiao As String = ""
        Dim Id_Proprietario As Double = 0
        Dim Sg_Proprietario As String = ""
        Dim Ds_Proprietario As String = ""
        Dim Id_Distribuidora As Double = 0
        Dim Sg_Distribuidora As String = ""
        Dim Ds_Distribuidora As String = ""
        Dim Id_Conjunto_Eletrico As Double = 0
        Dim Sg_Conjunto_Eletrico As String = ""
        Dim Ds_Conjunto_Eletrico As String = ""
        Dim Id_Subestacao As Double = 0
        Dim Sg_Subestacao As String = ""
        Dim Ds_Subestacao As String = ""
        Dim Id_Alimentador As Double = 0
        Dim Sg_Alimentador As String = ""
        Dim Ds_Alimentador As String = ""
        '----------------------------------------------------------------------------------------------------------------------------------------
        Try
            '------------------------------------------------------------------------------------------------------------------------------------
            Strsql = "SELECT `id`, `instalacao`, `descricao`" & vbCrLf & _
                        ", `id_regiao`, `sg_regiao`, `ds_regiao`" & vbCrLf & _
                        ", `id_proprietario`, `sg_proprietario`, `ds_proprietario`" & vbCrLf & _
                        ", `id_distribuidora`, `sg_distribuidora`, `ds_distribuidora`" & vbCrLf & _
                        ", `id_conjunto_eletrico`, `sg_conjunto_eletrico`, `ds_conjunto_eletrico`" & vbCrLf & _
                        ", `id_subestacao`, `sg_subestacao`, `ds_subestacao`" & vbCrLf & _
                        ", `id_alimentador`, `sg_alimentador`, `ds_alimentador`" & vbCrLf & _
                        ", `id_tipo_fase_conexao`, `sg_tipo_fase_conexao`, `ds_tipo_fase_conexao`" & vbCrLf & _
                        " FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_View_Un_Seccionador.Replace("`", "") & "`" & vbCrLf & _
                        " WHERE `id` = " & Id_Unity_Disconnector
            '------------------------------------------------------------------------------------------------------------------------------------
            If Query_Consult(Strsql, RecordSet, True, True) Then
                ' All reads and the Close happen inside this block, so a recordset that
                ' Query_Consult did not open is neither read nor closed.
                With RecordSet
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        ' Only the current row is read and there is no MoveNext. If the query ever
                        ' returned several rows, the first one would win.
                        If .RecordCount > 0 Then
                            ' IIf returns Object, and with Option Strict Off it is converted
                            ' implicitly to Double. A null `id` becomes 0, which later suppresses
                            ' all three unit fields, just as a missing row would.
                            Id_Un_Seccionador = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                            Instalacao = IIf(IsDBNull(.Fields("instalacao").Value), "", .Fields("instalacao").Value)
                            Descricao = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)

                            ' Region, owner, distributor, electrical set, substation and feeder
                            ' each follow the same id, code and description pattern, and the id is
                            ' the guard used when writing to the form.
                            Id_Regiao = IIf(IsDBNull(.Fields("id_regiao").Value), 0, .Fields("id_regiao").Value)
                            Sg_Regiao = IIf(IsDBNull(.Fields("sg_regiao").Value), "", .Fields("sg_regiao").Value)
                            Ds_Regiao = IIf(IsDBNull(.Fields("ds_regiao").Value), "", .Fields("ds_regiao").Value)

                            Id_Proprietario = IIf(IsDBNull(.Fields("id_proprietario").Value), 0, .Fields("id_proprietario").Value)
                            Sg_Proprietario = IIf(IsDBNull(.Fields("sg_proprietario").Value), "", .Fields("sg_proprietario").Value)
                            Ds_Proprietario = IIf(IsDBNull(.Fields("ds_proprietario").Value), "", .Fields("ds_proprietario").Value)

                            Id_Distribuidora = IIf(IsDBNull(.Fields("id_distribuidora").Value), 0, .Fields("id_distribuidora").Value)
                            Sg_Distribuidora = IIf(IsDBNull(.Fields("sg_distribuidora").Value), "", .Fields("sg_distribuidora").Value)
                            Ds_Distribuidora = IIf(IsDBNull(.Fields("ds_distribuidora").Value), "", .Fields("ds_distribuidora").Value)

                            Id_Conjunto_Eletrico = IIf(IsDBNull(.Fields("id_conjunto_eletrico").Value), 0, .Fields("id_conjunto_eletrico").Value)
                            Sg_Conjunto_Eletrico = IIf(IsDBNull(.Fields("sg_conjunto_eletrico").Value), "", .Fields("sg_conjunto_eletrico").Value)
                            Ds_Conjunto_Eletrico = IIf(IsDBNull(.Fields("ds_conjunto_eletrico").Value), "", .Fields("ds_conjunto_eletrico").Value)

                            Id_Subestacao = IIf(IsDBNull(.Fields("id_subestacao").Value), 0, .Fields("id_subestacao").Value)
                            Sg_Subestacao = IIf(IsDBNull(.Fields("sg_subestacao").Value), "", .Fields("sg_subestacao").Value)
                            Ds_Subestacao = IIf(IsDBNull(.Fields("ds_subestacao").Value), "", .Fields("ds_subestacao").Value)

                            Id_Alimentador = IIf(IsDBNull(.Fields("id_alimentador").Value), 0, .Fields("id_alimentador").Value)
                            Sg_Alimentador = IIf(IsDBNull(.Fields("sg_alimentador").Value), "", .Fields("sg_alimentador").Value)
                            Ds_Alimentador = IIf(IsDBNull(.Fields("ds_alimentador").Value), "", .Fields("ds_alimentador").Value)
                        End If
                        ' The recordset is closed here only when it was open. The Finally block
                        ' only drops the reference.
                        .Close()
                    End If
                End With
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
            If Id_Un_Seccionador > 0 Then
                Call Set_Value_Field_Id(Form_Owner, "Txt_Id_Un_Seccionador", Id_Un_Seccionador)
            End If
            ' The guard is repeated for each control. The fixed order is id first, then code, then
            ' description.
            If Id_Un_Seccionador > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_In_Un_Seccionador", Instalacao)
            End If
            If Id_Un_Seccionador > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Un_Seccionador", Descricao)
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
            If Id_Regiao > 0 Then
                Call Set_Value_Field_Id(Form_Owner, "Txt_Id_Regiao", Id_Regiao)
            End If
            If Id_Regiao > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Regiao", Sg_Regiao)
            End If
            If Id_Regiao > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Regiao", Ds_Regiao)
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
            If Id_Proprietario > 0 Then
                Call Set_Value_Field_Id(Form_Owner, "Txt_Id_Proprietario", Id_Proprietario)
            End If
            If Id_Proprietario > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Proprietario", Sg_Proprietario)
            End If
            If Id_Proprietario > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Proprietario", Ds_Proprietario)
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
            If Id_Distribuidora > 0 Then
                Call Set_Value_Field_Id(Form_Owner, "Txt_Id_Distribuidora", Id_Distribuidora)
            End If
            If Id_Distribuidora > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Distribuidora", Sg_Distribuidora)
            End If
            If Id_Distribuidora > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Distribuidora", Ds_Distribuidora)
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
            If Id_Conjunto_Eletrico > 0 Then
                Call Set_Value_Field_Id(Form_Owner, "Txt_Id_Conjunto_Eletrico", Id_Conjunto_Eletrico)
            End If
            If Id_Conjunto_Eletrico > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Conjunto_Eletrico", Sg_Conjunto_Eletrico)
            End If
            If Id_Conjunto_Eletrico > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Conjunto_Eletrico", Ds_Conjunto_Eletrico)
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
            If Id_Subestacao > 0 Then
                Call Set_Value_Field_Id(Form_Owner, "Txt_Id_Subestacao", Id_Subestacao)
            End If
            If Id_Subestacao > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Subestacao", Sg_Subestacao)
            End If
            If Id_Subestacao > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Subestacao", Ds_Subestacao)
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
            If Id_Alimentador > 0 Then
                Call Set_Value_Field_Id(Form_Owner, "Txt_Id_Alimentador", Id_Alimentador)
            End If
            If Id_Alimentador > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Alimentador", Sg_Alimentador)
            End If
            If Id_Alimentador > 0 Then
                Call Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Alimentador", Ds_Alimentador)
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
        Catch ex As Exception
            ' The most recent ADO error on the shared connection, the last entry in Errors, takes
            ' priority over the .NET exception text. Because nothing is rethrown, the caller
            ' returns normally with the form possibly only partly filled.
            With Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString(), Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        Finally
            ' This only releases the reference. Closing happened in the read block above.
            RecordSet = Nothing
        End Try
    End Sub

#End Region

#End Region

#Region "Un_Regulator"

    ''' <summary>
    ''' Returns the id of the regulator unit with the given installation, using the same
    ''' escaped-filter lookup as the switch version but against the regulator table.
    ''' </summary>
    Public Function Get_Id_Un_Regulator_By_Installation(ByVal Installation As String) As Long
        '----------------------------------------------------------------------------------------------------------------------------------------
        Return Get_Value_Field_Table("`id`", CO_Table_Un_Regulador,
                                                     "`instalacao` = '" & Set_String_MySql(Installation, True) & "'",
                                                     0, Integracao.BD_Falcon, False, False)
    End Function

#End Region

End Module
