' Loads one service-order row into form controls, and manages a MySQL temporary table that stages
' project reasons before they are saved for real. The staging flow is: Create (which drops and
' recreates the table empty), then Insert or Delete rows, then Load to show them in a grid, then
' Save to copy every staged row into the permanent table under one project id. All SQL runs on the
' shared Clas_MySQL.Adodb_Connection. MySQL temporary tables exist only in the session that
' created them, so every call in this flow must use that same open connection. Every method
' reports failures in a message box instead of throwing.
Imports System.Windows.Forms
Imports ADODB
Imports Falcon_Sup
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Mod_Head

Partial Public Module Mod_Ordem_Servico
#Region "Tabela ORDEM SERVIÇO"

	''' <summary>
	''' Matches each control to a column through Normalize_Column_Name applied to the control's
	''' Name. Only TextBox and DateTimePicker controls are filled; other control types are skipped.
	''' If no row matches pId and pId_Sub, the controls keep their current values.
	''' </summary>
	Public Sub Select_Os(ByVal pId As Double, ByVal pId_Sub As Integer, ByRef pCampos() As Control)
		Dim istrSQL As String = ""

		Dim irecRecord As New ADODB.Recordset

		Try

			istrSQL = "SELECT * FROM " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os & "" & " WHERE `id` = " & pId & " AND `id_sub` = " & pId_Sub

			If Query_Consult(istrSQL, irecRecord, True, True) Then
				With irecRecord
					If .State = ADODB.ObjectStateEnum.adStateOpen Then
						If .RecordCount > 0 Then
							For intLinha As Integer = 0 To pCampos.Length - 1
								If TypeOf pCampos(intLinha) Is TextBox Then
									' A database NULL becomes an empty string. Any other value is
									' assigned and converted to text.
									CType(pCampos(intLinha), TextBox).Text = IIf(IsDBNull(.Fields(Normalize_Column_Name(CType(pCampos(intLinha), TextBox).Name.ToString)).Value), "", .Fields(Normalize_Column_Name(CType(pCampos(intLinha), TextBox).Name.ToString)).Value)
								ElseIf TypeOf pCampos(intLinha) Is DateTimePicker Then
									' A NULL date is shown as the fixed placeholder date
									' 01/01/1900 rather than left empty.
									CType(pCampos(intLinha), DateTimePicker).Value = IIf(IsDBNull(.Fields(Normalize_Column_Name(CType(pCampos(intLinha), DateTimePicker).Name.ToString)).Value), "01/01/1900", .Fields(Normalize_Column_Name(CType(pCampos(intLinha), DateTimePicker).Name.ToString)).Value)
								End If
							Next intLinha
						End If

						.Close()
					End If
				End With
			End If

		Catch exError As Exception
			' This is the error pattern used throughout: show the most recent ADODB provider error
			' when there is one, otherwise the .NET exception message.
			With Clas_MySQL.Adodb_Connection
				If .Errors.Count > 0 Then
					MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Else
					MessageBox.Show("Erro: " & exError.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
				End If
			End With
		Finally

			' Runs on success and on failure. The recordset is closed above only when it was open.
			irecRecord = Nothing

		End Try
	End Sub
#End Region

#Region "TABELA TEMPORÁRIA *OS_PROJETO_MOTIVO* "

	Public Sub Drop_Temporary_Table_Os_Projeto_Motivo()

		Dim istrSQL As String = ""

		Try

			' Every method here builds the staging table name the same way: remove backticks from
			' the configured table name, add the tmp_ prefix, then quote it again. For example,
			' `abc` becomes `tmp_abc`. A change to this expression must be repeated in each
			' method.
			istrSQL = "DROP TEMPORARY TABLE IF EXISTS " & Clas_Main.Integracao.BD_Falcon & ".`" & "tmp_" & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo.Replace("`", "") & "`"

			Clas_MySQL.Adodb_Connection.Execute(istrSQL)

		Catch exError As Exception
			With Clas_MySQL.Adodb_Connection
				If .Errors.Count > 0 Then
					MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Else
					MessageBox.Show("Erro: " & exError.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
				End If
			End With
		End Try
	End Sub
	Public Sub Create_Temporary_Table_Os_Projeto_Motivo()

		Dim istrSQL As String = ""

		'Apaga a temporária antes de criar novamente.
		Drop_Temporary_Table_Os_Projeto_Motivo()
		' The drop above sits outside this Try and reports its own errors. A failed drop still
		' lets the create run, and IF NOT EXISTS then keeps any existing table.
		Try

			' id is AUTO_INCREMENT, but Insert supplies it explicitly. It serves as the grid's
			' sequence key and as the key Delete uses.
			istrSQL = "CREATE TEMPORARY TABLE IF NOT EXISTS " & Clas_Main.Integracao.BD_Falcon & ".`" & "tmp_" & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo.Replace("`", "") & "` (" &
								" `id` bigint(1) NOT NULL AUTO_INCREMENT ," &
								" `id_os_projeto` bigint(1) NOT NULL DEFAULT '0' ," &
								" `id_tipo_motivo_projeto` bigint(1) DEFAULT NULL ," &
								" `ds_tipo_motivo_projeto` varchar(255) DEFAULT NULL," &
								" PRIMARY KEY (`id`))" &
								" ENGINE=InnoDB DEFAULT CHARSET=latin1"

			Clas_MySQL.Adodb_Connection.Execute(istrSQL)

		Catch exError As Exception
			With Clas_MySQL.Adodb_Connection
				If .Errors.Count > 0 Then
					MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Else
					MessageBox.Show("Erro: " & exError.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
				End If
			End With
		End Try
	End Sub
	Public Sub Insert_Temporary_Table_OS_Projeto_Motivo(ByVal pId As Double, ByVal pId_Tipo_Motivo_Projeto As Double, ByVal pDs_Tipo_Motivo_Projeto As String, ByVal pId_Os_Projeto As Double, Optional ByVal pMensagem As Boolean = True)
		Dim istrSQL As String = ""
		Try

			' A reason type is rejected if it is already staged for any project. The check looks
			' at id_tipo_motivo_projeto alone.
			If Not VerificaRegistroTabela("`id_tipo_motivo_projeto`", _
																		Clas_Main.Integracao.BD_Falcon & ".`" & "tmp_" & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo.Replace("`", "") & "`", _
																		"`id_tipo_motivo_projeto` = " & pId_Tipo_Motivo_Projeto) Then

				' The single insert runs inside a transaction so the Catch block can issue
				' ROLLBACK.
				Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")

				istrSQL = "INSERT INTO " & Clas_Main.Integracao.BD_Falcon & ".`" & "tmp_" & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo.Replace("`", "") & "`"
				istrSQL &= "(`id`,`id_os_projeto`,`id_tipo_motivo_projeto`,`ds_tipo_motivo_projeto`) VALUES"
				' The description is escaped by Set_String_MySql and quoted. The numeric ids are
				' concatenated in their default string form.
				istrSQL &= "(" & pId & "," & pId_Os_Projeto & "," & pId_Tipo_Motivo_Projeto & ",'" & Set_String_MySql(pDs_Tipo_Motivo_Projeto, False) & "')"

				Clas_MySQL.Adodb_Connection.Execute(istrSQL)

				Clas_MySQL.Adodb_Connection.Execute("COMMIT")
			Else
				' With pMensagem False, a duplicate is skipped silently. Callers use this when
				' adding reasons in bulk.
				If pMensagem Then
					MessageBox.Show("Este motivo já foi incluído!", Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
			End If
		Catch exError As Exception
			With Clas_MySQL.Adodb_Connection
				If .Errors.Count > 0 Then
					MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
					' ROLLBACK is issued in both branches, so an open transaction is never left
					' behind.
					Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
				Else
					MessageBox.Show("Erro: " & exError.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
     Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
				End If
			End With
		End Try
	End Sub
	Public Sub Delete_Temporary_Table_Os_Projeto_Motivo(ByVal pId As Double)

		Dim istrSQL As String = ""

		Try

			Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")

			' Deleting an id that does not exist affects no rows and raises no error.
			istrSQL = "DELETE FROM " & Clas_Main.Integracao.BD_Falcon & ".`" & "tmp_" & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo.Replace("`", "") & "` WHERE `id` = " & pId
			Clas_MySQL.Adodb_Connection.Execute(istrSQL)

			Clas_MySQL.Adodb_Connection.Execute("COMMIT")

		Catch exError As Exception
			With Clas_MySQL.Adodb_Connection
				If .Errors.Count > 0 Then
					MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
				Else
					MessageBox.Show("Erro: " & exError.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
     Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
				End If
			End With
		End Try
	End Sub
	''' <summary>
	''' Returns SQL only. The aliases become grid headers, and Load hides columns by position, so
	''' Seq. and Projeto must stay first and second.
	''' </summary>
	Public Function Select_Visao_Temporary_Table_Os_Projeto_Motivo() As String

		Dim istrSQL As String = ""
		Dim istrOrdemCampos As String = ""

		istrOrdemCampos = "`id` 'Seq.', `id_os_projeto` 'Projeto', `id_tipo_motivo_projeto` 'Tipo Motivo', `ds_tipo_motivo_projeto` 'Descrição'   "

		istrSQL = "SELECT " & istrOrdemCampos & " FROM " & Clas_Main.Integracao.BD_Falcon & ".`" & "tmp_" & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo.Replace("`", "") & "`"

		Return istrSQL

	End Function
	''' <summary>
	''' Same columns as the display query but without aliases, for callers that read fields by their
	''' real names.
	''' </summary>
	Public Function Select_Temporary_Table_Os_Projeto_Motivo() As String

		Dim istrSQL As String = ""

		istrSQL = "SELECT `id`, `id_os_projeto`, `id_tipo_motivo_projeto`, `ds_tipo_motivo_projeto`   FROM " & Clas_Main.Integracao.BD_Falcon & ".`" & "tmp_" & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo.Replace("`", "") & "`"

		Return istrSQL

	End Function
	Public Sub Load_DataGridView_Temporary_Table_Os_Projeto_Motivo(ByRef pDataGridView As DataGridView)
		Call Clas_MySQL.FillDataGrid(Select_Visao_Temporary_Table_Os_Projeto_Motivo(), pDataGridView)
		pDataGridView.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
		' Hides the first two columns, Seq. and Projeto, leaving the reason type and description
		' visible.
		pDataGridView.Columns(0).Visible = False
		pDataGridView.Columns(1).Visible = False
	End Sub
	Public Sub Save_Temporary_Table_Os_Projeto_Motivo(ByVal pId As Double)
		Dim istrSQL As String = ""
		Dim istrCamposValores As String = ""
		Dim irecRecord As New ADODB.Recordset
		Try

			' Forces id to 0 and replaces id_os_projeto with pId, so every staged row is assigned
			' to the target project. Under MySQL's default mode, an id of 0 lets the permanent
			' table's AUTO_INCREMENT choose the key.
			istrSQL = "SELECT 0 `id`, " & pId & " `id_os_projeto`, `id_tipo_motivo_projeto`, `ds_tipo_motivo_projeto`   FROM " & Clas_Main.Integracao.BD_Falcon & ".`" & "tmp_" & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo.Replace("`", "") & "`"

			If Query_Consult(istrSQL, irecRecord, True, True) Then
				With irecRecord
					If .State = ADODB.ObjectStateEnum.adStateOpen Then
						If .RecordCount > 0 Then

							' One transaction covers every row. A failure partway through reaches
							' the Catch block, which rolls back the rows already inserted.
							Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")

							While Not .EOF
								'Coloca os valores dos campos para ser gravado.
								istrCamposValores = ""

								' Uses the permanent table name as configured, without the tmp_
								' prefix or backtick stripping.
								istrSQL = "INSERT INTO " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Projeto_Motivo & " SET "
								istrSQL &= "  `dt_cadastro` = CURRENT_TIMESTAMP(),"
								' For example, a staged row (type 5, 'X') with pId 12 produces SET
								' `dt_cadastro` = CURRENT_TIMESTAMP(), `id` = 0, `id_os_projeto` =
								' 12, `id_tipo_motivo_projeto` = 5, `ds_tipo_motivo_projeto` =
								' 'X', followed by the user fields.
								For intValor As Integer = 0 To .Fields.Count - 1
									' A comma goes only before the second and later pairs. The
									' dt_cadastro fragment already ends with a comma, so the first
									' pair follows it directly.
									istrCamposValores &= IIf(istrCamposValores.Trim <> "", ",", "")

									istrCamposValores &= "`" & .Fields(intValor).Name.ToString & "` = "

									If Not IsDBNull(.Fields(intValor).Value) Then
										' The date test runs before the numeric test. Text that
										' parses as a date is therefore written through
										' Set_Date_MySql.
										If IsDate(.Fields(intValor).Value) Then
											istrCamposValores &= "'" & Set_Date_MySql(.Fields(intValor).Value, True) & "'"
										ElseIf IsNumeric(.Fields(intValor).Value) Then
											istrCamposValores &= Set_Double_MySql(.Fields(intValor).Value)
										Else
											istrCamposValores &= "'" & Set_String_MySql(.Fields(intValor).Value, False) & "'"
										End If
									Else
										istrCamposValores &= "NULL"
									End If
								Next intValor

								'Inclui os campos de Usuário, Estação no insert.
								istrCamposValores &= Set_User_Table_Name("", "")

								Clas_MySQL.Adodb_Connection.Execute(istrSQL & istrCamposValores)

								.MoveNext()
							End While

							' The staging table is left as it is after the copy. Clearing it, or
							' calling Create again, is up to the caller.
							Clas_MySQL.Adodb_Connection.Execute("COMMIT")

						End If
						.Close()
					End If
				End With
			End If
		Catch exError As Exception
			With Clas_MySQL.Adodb_Connection
				If .Errors.Count > 0 Then
					MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
				Else
					MessageBox.Show("Erro: " & exError.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
     Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
				End If
			End With
		End Try
		' Sits outside the Try block, so the reference is released after errors as well.
		irecRecord = Nothing
	End Sub
#End Region

End Module
