Imports System.Data.OleDb
Imports ADODB
Imports System.Data.SqlClient
Imports GemBox.Spreadsheet

Imports TatukGIS.NDK

Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL

Partial Public Module Mod_Ordem_Servico

    ''' <summary>
    ''' Validates the required controls and opens a transaction. It builds one INSERT ... SET from
    ''' the controls whose normalized names it recognizes, then writes the new id into control 0. It
    ''' records the OS status, updates the situation types and the release date, and commits. It
    ''' returns False, with no database work, when validation fails, and returns False after a
    ''' ROLLBACK when any step throws.
    ''' </summary>
    Public Function Insert_Os_Liberar(ByRef pCampos() As Control, ByRef pCampos_Obrigatorios() As Control) As Boolean

#Region "DECLARACAO DE VARIAVEIS"

        ' Positions 0, 1 and 2 of pCampos must hold the id, OS and sub-OS controls. Positions 1
        ' and 2 are cast to TextBox after the insert, so any other control type there throws
        ' inside the Try and rolls everything back.
        Dim II_ID As Integer = 0
        Dim II_Os As Integer = 1
        Dim II_Sub_Os As Integer = 2

        Dim lngid As Double = 0

        ' Stays at Date's default value unless a DateTimePicker normalizes to dt_liberacao, and
        ' that value is still passed to Update_OS_Dt_Liberacao.
        Dim dtmBase_Dados As Date

        Dim Campo As Control
        Dim strNomeCampo As String = ""
        Dim strSQL As String = ""
        Dim strMsg As String = ""
#End Region
        ' A non-empty message means at least one required control failed, so the method stops
        ' before any transaction starts.
        strMsg = TestarCampos(pCampos_Obrigatorios)

        If strMsg.Length > 0 Then
            MessageBox.Show(strMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Return False
        End If

        Try

            ' Every statement below runs on the shared Adodb_Connection between this and the
            ' COMMIT or ROLLBACK.
            Adodb_Connection.Execute("START TRANSACTION")

            strSQL = "INSERT INTO " & Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Liberar & " SET "

            ' dt_cadastro comes first, so each field appended in the loop can start with ", ".
            strSQL &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"

            For Each Campo In pCampos

                ' Matching uses the normalized, lower-cased name. Controls that match no case
                ' below add nothing to the statement.
                strNomeCampo = Normaliza_Campo_Normal(Campo.Name.ToString)

                If TypeOf Campo Is DateTimePicker Then

                    If strNomeCampo.ToLower = "dt_liberacao" Then
                        dtmBase_Dados = CType(Campo, DateTimePicker).Value
                        strSQL &= ", `" & strNomeCampo & "` = '" & Set_Date_MySql(dtmBase_Dados) & "'"
                    End If

                ElseIf TypeOf Campo Is TextBox Then

                    If strNomeCampo.ToLower = "id_os" Then
                        ' The column is written as NULL unless the text is numeric and above zero.
                        ' For example, "15" is written as 15, while "0", "" or "abc" become NULL.
                        strSQL &= ", `" & strNomeCampo & "` = " & IIf(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0) > 0, Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0))), "NULL")
                    ElseIf strNomeCampo.ToLower = "id_os_sub" Then
                        strSQL &= ", `" & strNomeCampo & "` = " & IIf(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0) > 0, Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0))), "NULL")
                    ElseIf strNomeCampo.ToLower = "id_tipo_motivo_liberar" Then

                        ' Replace removes "id" from "id_tipo_motivo_liberar", which leaves
                        ' "_tipo_motivo_liberar". The two lines therefore write the columns
                        ' id_tipo_motivo_liberar and ds_tipo_motivo_liberar.
                        strSQL &= ", `id" & strNomeCampo.Replace("id", "") & "` = " & IIf(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0) > 0, Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0))), "NULL")

                        ' The description is read from the table that Get_Table_Name gives for
                        ' this control's name, filtered by the same id. Non-numeric text looks up
                        ' id 0.
                        strSQL &= ", `ds" & strNomeCampo.Replace("id", "") & "` = " & Set_String_MySql_Id(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0), GetValorCampoTabela("`descricao`", Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(CType(Campo, TextBox).Name.ToString), "`id` = " & Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0)))))

                    ElseIf strNomeCampo.ToLower = "observacao" Then
                        ' Only the observation text is quoted. It passes through Set_String_MySql
                        ' before it is embedded.
                        strSQL &= ", `" & strNomeCampo & "` = '" & Set_String_MySql(CType(Campo, TextBox).Text) & "'"

                    End If

                End If

            Next

            strSQL &= Set_User_Table_Name()

            Adodb_Connection.Execute(strSQL)

            ' Pegar o último ID do Cadastro
            lngid = Get_Last_Insert_ID(Clas_Pad_Pesq.istrTabela_Os_Liberar, Integracao.BD_Falcon)

            ' Retorna o ID cadastrado.
            pCampos(II_ID).Text = lngid

            ' Inserir a Situação da Ordem de Serviço
            Insert_OS_Situacao(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(II_Os), TextBox).Text), CType(pCampos(II_Os), TextBox).Text, 0)), Convert.ToInt64(IIf(IsNumeric(CType(pCampos(II_Sub_Os), TextBox).Text), CType(pCampos(II_Sub_Os), TextBox).Text, 0)), iint_Tipo_Situacao_Os_Incluida, iint_Tipo_Situacao_Sub_Os_Liberada_Operacao)

            ' Update na Tipo de Situação da Ordem de Serviço
            ' Update na Tipo de Situação da Sub Ordem de Serviço
            Update_Os_Tipo_Situacao_Os_Tipo_Situacao_Sub_Os(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(II_Os), TextBox).Text), CType(pCampos(II_Os), TextBox).Text, 0)), Convert.ToInt64(IIf(IsNumeric(CType(pCampos(II_Sub_Os), TextBox).Text), CType(pCampos(II_Sub_Os), TextBox).Text, 0)), iint_Tipo_Situacao_Os_Incluida, iint_Tipo_Situacao_Sub_Os_Liberada_Operacao, "Liberar")

            ' Update na Data de Liberação da Ordem de Serviço
            Update_OS_Dt_Liberacao(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(II_Os), TextBox).Text), CType(pCampos(II_Os), TextBox).Text, 0)), Convert.ToInt64(IIf(IsNumeric(CType(pCampos(II_Sub_Os), TextBox).Text), CType(pCampos(II_Sub_Os), TextBox).Text, 0)), dtmBase_Dados)

            ' This is reached only if the insert, the id lookup and all three follow-up calls
            ' return without throwing.
            Adodb_Connection.Execute("COMMIT")

            Return True

        Catch ex As Exception
            ' Both branches roll back. When ADODB has recorded provider errors, the last one is
            ' shown instead of the .NET exception text.
            If Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Adodb_Connection.Execute("ROLLBACK")
            Else
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Adodb_Connection.Execute("ROLLBACK")
            End If

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Follows the same transaction pattern as Insert_Os_Liberar, but for the scheduling table. No
    ''' status row is inserted here. The situation update is called with zero types and the
    ''' "Agendar_1" label, and then the scheduling date is written.
    ''' </summary>
    Public Function Insert_Os_Agendamento(ByRef pCampos() As Control) As Boolean

#Region "DECLARACAO DE VARIAVEIS"

        Dim II_ID As Integer = 0
        Dim II_Os As Integer = 1
        Dim II_Sub_Os As Integer = 2

        Dim lngid As Double = 0

        ' Keeps Date's default value unless a DateTimePicker normalizes to dt_agendamento, and is
        ' passed to Update_OS_Dt_Agendamento either way.
        Dim dtmBase_Dados As Date

        Dim Campo As Control
        Dim strNomeCampo As String = ""

#End Region

        ' Only the id, OS and sub-OS controls are validated. If pCampos has fewer than three
        ' elements, this line throws before the Try.
        Dim strMsg As String = TestarCampos({pCampos(II_ID), pCampos(II_Os), pCampos(II_Sub_Os)})

        Dim strSQL As String = ""

        If strMsg.Length > 0 Then
            MessageBox.Show(strMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Return False
        End If


        Try

            Adodb_Connection.Execute("START TRANSACTION")

            strSQL = "INSERT INTO " & Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Agendamento & " SET "

            strSQL &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"

            For Each Campo In pCampos

                strNomeCampo = Normaliza_Campo_Normal(Campo.Name.ToString)

                If TypeOf Campo Is DateTimePicker Then

                    ' Any other DateTimePicker in pCampos is ignored.
                    If strNomeCampo.ToLower = "dt_agendamento" Then
                        dtmBase_Dados = CType(Campo, DateTimePicker).Value
                        strSQL &= ", `" & strNomeCampo & "` = '" & Set_Date_MySql(dtmBase_Dados) & "'"
                    End If

                ElseIf TypeOf Campo Is TextBox Then

                    If strNomeCampo.ToLower = "id_os" Then
                        strSQL &= ", `" & strNomeCampo & "` = " & IIf(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0) > 0, Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0))), "NULL")
                    ElseIf strNomeCampo.ToLower = "id_os_sub" Then
                        strSQL &= ", `" & strNomeCampo & "` = " & IIf(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0) > 0, Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0))), "NULL")
                    ElseIf strNomeCampo.ToLower = "tempo_estimado" Then
                        ' Uses the same rule as the ids: "3" is written as 3, while zero or
                        ' non-numeric text becomes NULL.
                        strSQL &= ", `" & strNomeCampo & "` = " & IIf(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0) > 0, Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(CType(Campo, TextBox).Text) = True, CType(Campo, TextBox).Text, 0))), "NULL")
                    ElseIf strNomeCampo.ToLower = "observacao" Then
                        strSQL &= ", `" & strNomeCampo & "` = '" & Set_String_MySql(CType(Campo, TextBox).Text) & "'"

                    End If

                End If

            Next

            strSQL &= Set_User_Table_Name()

            ' The statement ends with the assignments returned by Set_User_Table_Name after the
            ' form fields.
            Adodb_Connection.Execute(strSQL)

            ' Pegar o último ID do Cadastro
            lngid = Get_Last_Insert_ID(Clas_Pad_Pesq.istrTabela_Os_Agendamento, Integracao.BD_Falcon)

            ' Retorna o ID cadastrado.
            pCampos(II_ID).Text = lngid

            ' Update na Tipo de Situação da Ordem de Serviço
            ' Update na Tipo de Situação da Sub Ordem de Serviço
            Update_Os_Tipo_Situacao_Os_Tipo_Situacao_Sub_Os(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(II_Os), TextBox).Text), CType(pCampos(II_Os), TextBox).Text, 0)), Convert.ToInt64(IIf(IsNumeric(CType(pCampos(II_Sub_Os), TextBox).Text), CType(pCampos(II_Sub_Os), TextBox).Text, 0)), 0, 0, "Agendar_1")

            ' Update na Data de Agendamento da Ordem de Serviço
            Update_OS_Dt_Agendamento(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(II_Os), TextBox).Text), CType(pCampos(II_Os), TextBox).Text, 0)), Convert.ToInt64(IIf(IsNumeric(CType(pCampos(II_Sub_Os), TextBox).Text), CType(pCampos(II_Sub_Os), TextBox).Text, 0)), dtmBase_Dados)

            ' A failure in either follow-up update skips this line, and the Catch rolls back the
            ' inserted row.
            Adodb_Connection.Execute("COMMIT")

            Return True

        Catch ex As Exception
            ' This handler is the same as the one in Insert_Os_Liberar: show the last provider
            ' error if there is one, otherwise the exception message, and roll back in both cases.
            If Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Adodb_Connection.Execute("ROLLBACK")
            Else
                MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Adodb_Connection.Execute("ROLLBACK")
            End If

            Return False

        End Try

    End Function

End Module
