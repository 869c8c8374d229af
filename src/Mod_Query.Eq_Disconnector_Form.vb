' Loads one disconnector equipment record by id from a database view through ADODB and copies its
' values into named text controls on a caller-supplied form. The function builds a SELECT against
' the schema and view names held by Clas_Main and Clas_Objetos, runs it through Clas_MySQL, and
' reads the row into local variables with neutral defaults for nulls. It closes the recordset,
' then writes each value that is present into a control. The control's name is a fixed prefix plus
' an optional "_" alias suffix, and the write goes through a Clas_Objetos setter for ids, strings
' or decimals. Any exception is shown in a message box and turned into a False result; the shared
' connection Clas_MySQL.Adodb_Connection is only read, for its error list.
Imports System.ComponentModel
Imports ADODB
Imports System.Runtime.InteropServices
Imports Falcon_Sup

Public Module Mod_Query

    ''' <summary>
    ''' Returns True when Id is zero or negative, in which case nothing is queried or written. It
    ''' also returns True after a lookup whether or not a row was found, and returns False only when
    ''' an exception is caught. Alias_Value lets one form hold several disconnector blocks: with
    ''' Alias_Value "2" the serial number goes to "Txt_Nr_Serie_2", and with "" it goes to
    ''' "Txt_Nr_Serie".
    ''' </summary>
    Public Function Set_Dmv_Eq_Disconnector(ByVal Form_Owner As System.Windows.Forms.Form, ByVal Id As Double, Optional ByVal Alias_Value As String = "") As Boolean

        ' The defaults matter. A Double set to Nothing is 0, a Date set to Nothing is 01/01/0001,
        ' and strings start empty. With no row, every gate below fails and no control is touched.
        Dim Id_Eq_Seccionador As Double = Nothing
        Dim Ds_Eq_Seccionador As String = String.Empty
        Dim Nr_Serie_Eq_Seccionador As String = String.Empty
        Dim Dt_Retirado_Eq_Seccionador As Date = Nothing
        Dim Dt_Instalacao_Eq_Seccionador As Date = Nothing
        Dim Id_Regiao As Double = Nothing
        Dim Sg_Regiao As String = String.Empty
        Dim Ds_Regiao As String = String.Empty
        Dim Id_Situacao_Eq_Seccionador As Double = Nothing
        Dim Sg_Situacao_Eq_Seccionador As String = String.Empty
        Dim Ds_Situacao_Eq_Seccionador As String = String.Empty
        Dim Id_Posicao_Eq_Seccionador As Double = Nothing
        Dim Sg_Posicao_Eq_Seccionador As String = String.Empty
        Dim Ds_Posicao_Eq_Seccionador As String = String.Empty
        Dim Id_Proprietario As Double = Nothing
        Dim Sg_Proprietario As String = String.Empty
        Dim Ds_Proprietario As String = String.Empty
        Dim Id_Tipo_Eq_Seccionador As Double = Nothing
        Dim Sg_Tipo_Eq_Seccionador As String = String.Empty
        Dim Ds_Tipo_Eq_Seccionador As String = String.Empty
        Dim Id_Tipo_Corrente As Double = Nothing
        Dim Vl_Tipo_Corrente As Double = Nothing
        Dim Ds_Tipo_Corrente As String = String.Empty
        Dim Id_Tipo_Capacidade_Elo_Fusivel As Double = Nothing
        Dim Sg_Tipo_Capacidade_Elo_Fusivel As String = String.Empty
        Dim Ds_Tipo_Capacidade_Elo_Fusivel As String = String.Empty
        Dim Id_Material_Almox As Double = Nothing
        Dim Ds_Material_Almox As String = String.Empty


        Dim SQL As String = Nothing
        ' The recordset is created up front so the Finally block can release it on every exit
        ' path.
        Dim Reader As Recordset = New Recordset

        Try

            ' A non-positive id skips both the query and all control writes but still falls
            ' through to Return True.
            If Id > 0 Then

                ' Backticks are stripped from the schema and view names so neither can end its
                ' quoted identifier early. Id is concatenated as its string form, so Id = 15
                ' yields "WHERE `id` = 15".
                SQL = "SELECT `id`, `nr_serie`, `descricao`, `dt_retirado`, `dt_instalacao` " & vbCrLf &
                      ", `id_regiao`, `sg_regiao`, `ds_regiao` " & vbCrLf &
                      ", `id_situacao_eq_seccionador`, `sg_situacao_eq_seccionador`, `ds_situacao_eq_seccionador` " & vbCrLf &
                      ", `id_posicao_eq_seccionador`, `sg_posicao_eq_seccionador`, `ds_posicao_eq_seccionador` " & vbCrLf &
                      ", `id_proprietario`, `sg_proprietario`, `ds_proprietario` " & vbCrLf &
                      ", `id_tipo_eq_seccionador`, `sg_tipo_eq_seccionador`, `ds_tipo_eq_seccionador`" & vbCrLf &
                      ", `id_tipo_corrente`, `vl_tipo_corrente`, `ds_tipo_corrente`" & vbCrLf &
                      ", `id_tipo_capacidade_elo_fusivel`, `sg_tipo_capacidade_elo_fusivel`, `ds_tipo_capacidade_elo_fusivel`" & vbCrLf &
                      ", `id_material_almox`, `ds_material_almox`" & vbCrLf &
                      "FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Eq_Seccionador.Replace("`", "") & "` " & vbCrLf &
                      "WHERE `id` = " & Id

                ' Rows are read only when the query call reports success and the recordset is
                ' actually open; otherwise every variable keeps its default.
                If Clas_MySQL.Query_Consult(SQL, Reader, True, True) = True Then
                    With Reader
                        If .State = ObjectStateEnum.adStateOpen Then

                            ' Only the row under the cursor is read; RecordCount = 0 leaves all
                            ' defaults in place, yet the recordset is still closed below.
                            If .RecordCount > 0 Then

                                'Carrega Dados na Variável
                                Ds_Eq_Seccionador = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)

                                Nr_Serie_Eq_Seccionador = IIf(IsDBNull(.Fields("nr_serie").Value), "", .Fields("nr_serie").Value)

                                ' The fallback string is converted to Date on assignment. Day and
                                ' month are both 01, so the result is the same whether the culture
                                ' reads it day-first or month-first.
                                Dt_Instalacao_Eq_Seccionador = IIf(IsDBNull(.Fields("dt_instalacao").Value), "01/01/1900", .Fields("dt_instalacao").Value)

                                Dt_Retirado_Eq_Seccionador = IIf(IsDBNull(.Fields("dt_retirado").Value), "01/01/1900", .Fields("dt_retirado").Value)

                                Id_Regiao = IIf(IsDBNull(.Fields("id_regiao").Value), 0, .Fields("id_regiao").Value)

                                Sg_Regiao = IIf(IsDBNull(.Fields("sg_regiao").Value), "", .Fields("sg_regiao").Value)

                                Ds_Regiao = IIf(IsDBNull(.Fields("ds_regiao").Value), "", .Fields("ds_regiao").Value)

                                Id_Situacao_Eq_Seccionador = IIf(IsDBNull(.Fields("id_situacao_eq_seccionador").Value), 0, .Fields("id_situacao_eq_seccionador").Value)

                                Sg_Situacao_Eq_Seccionador = IIf(IsDBNull(.Fields("sg_situacao_eq_seccionador").Value), "", .Fields("sg_situacao_eq_seccionador").Value)

                                Ds_Situacao_Eq_Seccionador = IIf(IsDBNull(.Fields("ds_situacao_eq_seccionador").Value), "", .Fields("ds_situacao_eq_seccionador").Value)

                                Id_Posicao_Eq_Seccionador = IIf(IsDBNull(.Fields("id_posicao_eq_seccionador").Value), 0, .Fields("id_posicao_eq_seccionador").Value)

                                Sg_Posicao_Eq_Seccionador = IIf(IsDBNull(.Fields("sg_posicao_eq_seccionador").Value), "", .Fields("sg_posicao_eq_seccionador").Value)

                                Ds_Posicao_Eq_Seccionador = IIf(IsDBNull(.Fields("ds_posicao_eq_seccionador").Value), "", .Fields("ds_posicao_eq_seccionador").Value)

                                Id_Proprietario = IIf(IsDBNull(.Fields("id_proprietario").Value), 0, .Fields("id_proprietario").Value)

                                Sg_Proprietario = IIf(IsDBNull(.Fields("sg_proprietario").Value), "", .Fields("sg_proprietario").Value)

                                Ds_Proprietario = IIf(IsDBNull(.Fields("ds_proprietario").Value), "", .Fields("ds_proprietario").Value)

                                Id_Tipo_Eq_Seccionador = IIf(IsDBNull(.Fields("id_tipo_eq_seccionador").Value), 0, .Fields("id_tipo_eq_seccionador").Value)

                                Sg_Tipo_Eq_Seccionador = IIf(IsDBNull(.Fields("sg_tipo_eq_seccionador").Value), "", .Fields("sg_tipo_eq_seccionador").Value)

                                Ds_Tipo_Eq_Seccionador = IIf(IsDBNull(.Fields("ds_tipo_eq_seccionador").Value), "", .Fields("ds_tipo_eq_seccionador").Value)

                                Id_Tipo_Corrente = IIf(IsDBNull(.Fields("id_tipo_corrente").Value), 0, .Fields("id_tipo_corrente").Value)

                                ' A null vl_tipo_corrente becomes 0, which is still written later
                                ' whenever the matching id is positive.
                                Vl_Tipo_Corrente = IIf(IsDBNull(.Fields("vl_tipo_corrente").Value), 0, .Fields("vl_tipo_corrente").Value)

                                Ds_Tipo_Corrente = IIf(IsDBNull(.Fields("ds_tipo_corrente").Value), "", .Fields("ds_tipo_corrente").Value)

                                Id_Tipo_Capacidade_Elo_Fusivel = IIf(IsDBNull(.Fields("id_tipo_capacidade_elo_fusivel").Value), 0, .Fields("id_tipo_capacidade_elo_fusivel").Value)

                                Sg_Tipo_Capacidade_Elo_Fusivel = IIf(IsDBNull(.Fields("sg_tipo_capacidade_elo_fusivel").Value), "", .Fields("sg_tipo_capacidade_elo_fusivel").Value)

                                Ds_Tipo_Capacidade_Elo_Fusivel = IIf(IsDBNull(.Fields("ds_tipo_capacidade_elo_fusivel").Value), "", .Fields("ds_tipo_capacidade_elo_fusivel").Value)

                                Id_Material_Almox = IIf(IsDBNull(.Fields("id_material_almox").Value), 0, .Fields("id_material_almox").Value)

                                Ds_Material_Almox = IIf(IsDBNull(.Fields("ds_material_almox").Value), "", .Fields("ds_material_almox").Value)


                            End If

                            ' Closing here, inside the open-state check, finishes all database
                            ' work before any form control is written.
                            .Close()

                        End If
                    End With
                End If


                ' Whitespace-only text counts as empty and leaves the control unchanged, while
                ' non-blank text is written as it came from the database, including any
                ' surrounding spaces.
                If Ds_Eq_Seccionador.Trim.Length > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Eq_Seccionador)
                End If

                If Nr_Serie_Eq_Seccionador.Trim.Length > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Nr_Serie" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Nr_Serie_Eq_Seccionador)
                End If

                ' The real filter is the strict comparison. Both the null fallback 01/01/1900 and
                ' the untouched default 01/01/0001 fail it, so a stored date of exactly 1900-01-01
                ' is never shown.
                If IsDate(Dt_Instalacao_Eq_Seccionador) Then
                    If Dt_Instalacao_Eq_Seccionador.Date > CDate("01/01/1900") Then
                        ' The date is written as text in day-first form: 5 March 2019 becomes
                        ' "05/03/2019", whatever the machine culture.
                        Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Instalacao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Dt_Instalacao_Eq_Seccionador, "dd/MM/yyyy"))
                    End If
                End If

                If IsDate(Dt_Retirado_Eq_Seccionador) Then
                    If Dt_Retirado_Eq_Seccionador.Date > CDate("01/01/1900") Then
                        Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Retirado" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Format(Dt_Retirado_Eq_Seccionador, "dd/MM/yyyy"))
                    End If
                End If

                ' Each lookup group (id, code, description) is gated on its id alone. A positive
                ' id also writes its code and description even when they are empty strings, which
                ' clears those controls. A zero id leaves all three untouched.
                If Id_Regiao > 0 Then
                    Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Regiao)
                End If

                If Id_Regiao > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Regiao)
                End If

                If Id_Regiao > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Regiao" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Regiao)
                End If

                ' The status group follows the same id-gated triple: the id through the id setter,
                ' then code and description as strings.
                If Id_Situacao_Eq_Seccionador > 0 Then
                    Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Situacao_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Situacao_Eq_Seccionador)
                End If

                If Id_Situacao_Eq_Seccionador > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Situacao_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Situacao_Eq_Seccionador)
                End If

                If Id_Situacao_Eq_Seccionador > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Situacao_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Situacao_Eq_Seccionador)
                End If

                ' The position group is gated the same way on Id_Posicao_Eq_Seccionador.
                If Id_Posicao_Eq_Seccionador > 0 Then
                    Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Posicao_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Posicao_Eq_Seccionador)
                End If

                If Id_Posicao_Eq_Seccionador > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Posicao_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Posicao_Eq_Seccionador)
                End If

                If Id_Posicao_Eq_Seccionador > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Posicao_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Posicao_Eq_Seccionador)
                End If

                ' The owner group uses the same pattern, so a null id_proprietario column (mapped
                ' to 0) leaves all three owner controls as they were.
                If Id_Proprietario > 0 Then
                    Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Proprietario" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Proprietario)
                End If

                If Id_Proprietario > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Proprietario" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Proprietario)
                End If

                If Id_Proprietario > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Proprietario" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Proprietario)
                End If

                ' The equipment type group repeats the triple under Id_Tipo_Eq_Seccionador.
                If Id_Tipo_Eq_Seccionador > 0 Then
                    Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Tipo_Eq_Seccionador)
                End If

                If Id_Tipo_Eq_Seccionador > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Tipo_Eq_Seccionador)
                End If

                If Id_Tipo_Eq_Seccionador > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Eq_Seccionador" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Tipo_Eq_Seccionador)
                End If

                ' The current-type group differs in its middle member, a numeric value written
                ' through the decimal setter. For example, id 3 with a null value writes 3, then
                ' 0, then the description.
                If Id_Tipo_Corrente > 0 Then
                    Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Corrente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Tipo_Corrente)
                End If

                If Id_Tipo_Corrente > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_Decimal(Form_Owner, "Txt_Vl_Tipo_Corrente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Vl_Tipo_Corrente)
                End If

                If Id_Tipo_Corrente > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Corrente" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Tipo_Corrente)
                End If

                ' The fuse-link capacity group returns to the code-and-description pattern, gated
                ' on its own id.
                If Id_Tipo_Capacidade_Elo_Fusivel > 0 Then
                    Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Capacidade_Elo_Fusivel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Tipo_Capacidade_Elo_Fusivel)
                End If

                If Id_Tipo_Capacidade_Elo_Fusivel > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Sg_Tipo_Capacidade_Elo_Fusivel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Sg_Tipo_Capacidade_Elo_Fusivel)
                End If

                If Id_Tipo_Capacidade_Elo_Fusivel > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tipo_Capacidade_Elo_Fusivel" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Tipo_Capacidade_Elo_Fusivel)
                End If

                ' The material group has only an id and a description, and both depend on
                ' Id_Material_Almox being positive.
                If Id_Material_Almox > 0 Then
                    Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Id_Material_Almox)
                End If

                If Id_Material_Almox > 0 Then
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Material_Almox" & IIf(Alias_Value.Trim.Length > 0, "_" & Alias_Value, ""), Ds_Material_Almox)
                End If

            End If

            ' Reached both when the row was found and when the query returned nothing, so a caller
            ' cannot tell a missing record from a loaded one by this result.
            Return True

        Catch ex As Exception

            ' When the shared connection's Errors collection has entries, the description of the
            ' last one is shown instead of the .NET exception message. Otherwise ex.Message is
            ' used, and both use the application's default message box title.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With

            ' This is the only path that yields False, and it is taken only after the message box
            ' has been dismissed.
            Return False

        Finally
            ' Runs after either Return, so the recordset reference is dropped on success and on
            ' error alike.
            Reader = Nothing

        End Try

    End Function

End Module
