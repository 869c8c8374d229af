' Writes project-related rows to a MySQL database through the shared Adodb_Connection. Two
' routines record a project situation, copying its code and description from the situation table.
' Two others copy one catalogue row, a notable point or a sectioning unit, into the matching
' project table with INSERT ... SELECT, adding movement-type data and an order description read
' from the Vida database. Each write runs between START TRANSACTION and COMMIT. Any exception
' shows a message box and then sends ROLLBACK. The material routine only reads a column list and
' builds the start of a statement.
Option Explicit On

Imports Falcon_Sup.Mod_String
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_MySQL
Imports Falcon_Sup.Mod_Forms
Imports System.Windows.Forms
Imports ADODB
Imports GemBox.Spreadsheet
Imports System.Math
Imports Falcon_Sup
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_Head

Partial Public Module Mod_Query

    ''' <summary>
    ''' Objetivo: Inserir registro nas situações dos projetos
    ''' </summary>
    Public Sub Insert_Situation_Project(ByVal Id_Project As Double, ByVal Id_Situation_Project As Double, Optional ByVal Dt_Situation As Date = Nothing, Optional ByVal Observation As String = "")

        ' The statement is built as one INSERT ... SET string with every value inlined as text.
        ' Numeric ids are concatenated directly, and each text value passes through
        ' Set_String_MySql before being wrapped in single quotes. Database and table names have
        ' their backticks stripped before being wrapped in backticks again.
        Dim str_Query As String = String.Empty

        Try
            ' A project id of zero or less skips all work silently: no statement, no transaction
            ' and no message.
            If Id_Project > 0 Then

                'Montagem da query
                str_Query = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Projeto_Sit.Replace("`", "") & "` " & _
                            "SET " & _
                                "`dt_cadastro` = CURRENT_TIMESTAMP(), " & _
                                "`id_projeto` = " & Id_Project & ", " & _
                                "`id_situacao_projeto` = " & Id_Situation_Project & ", " & _
                                "`sg_situacao_projeto` = '" & Set_String_MySql(Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Projeto, "`id`= " & Id_Situation_Project, "", Integracao.BD_Falcon.Replace("`", ""), False, False), False) & "', " & _
                                "`ds_situacao_projeto` = '" & Set_String_MySql(Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Projeto, "`id`= " & Id_Situation_Project, "", Integracao.BD_Falcon.Replace("`", ""), False, False), False) & "', " & _
                                "`observacao` = '" & Set_String_MySql(Observation, False) & "'"
                'Fim da Montagem da query

                'Verificar se foi informado um data superior a 1900-01-01 (datas vindas do vida que o usuário digitou)
                If Dt_Situation < "1900-01-01" Then
                    ' A Date parameter cannot be Nothing, so an omitted Dt_Situation arrives as
                    ' the type's default (year 1). The comparison above converts the string to a
                    ' Date and finds that default earlier than 1900-01-01, so the server's current
                    ' time is stored instead.
                    str_Query += ", " & _
                                 "`dt_situacao` = CURRENT_TIMESTAMP()"
                Else
                    ' A caller-supplied date from 1900-01-01 onward is converted by Set_Date_MySql
                    ' and stored as a quoted literal.
                    str_Query += ", " & _
                                "`dt_situacao` = '" & Set_Date_MySql(Dt_Situation, True) & "'"
                End If

                ' Set_User_Table_Name's result is concatenated straight after the dt_situacao
                ' assignment with no separator added here. Any non-empty output therefore has to
                ' supply its own leading comma for the statement to stay valid.
                str_Query += Set_User_Table_Name("", "")

                'Iniciar transação
                Adodb_Connection.Execute("START TRANSACTION")

                ' The single INSERT runs between START TRANSACTION and COMMIT on the shared
                ' connection. If it throws, COMMIT is skipped and the catch block issues ROLLBACK.
                Adodb_Connection.Execute(str_Query)

                'Gravações no banco de dados
                Adodb_Connection.Execute("COMMIT")

            End If

        Catch ex As Exception
            'Mensagem de erro
            With Adodb_Connection
                ' ROLLBACK is sent whether or not the ADODB provider reported an error.
                If .Errors.Count > 0 Then
                    ' The ADODB Errors collection is checked first, so the provider's last
                    ' recorded error description is shown rather than the .NET exception text.
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                Else
                    ' When the provider collection is empty, the .NET exception message is shown
                    ' instead.
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
        End Try

    End Sub

    ''' <summary>
    '''   Inserir projetos no material do projeto
    ''' </summary>
    Public Sub Insert_Project_Material(ByVal Id_Project As Double, ByVal Pn_Estructe As Double)

        Dim str_Query As String = String.Empty
        ' The column list is read before the Try block, so an exception from
        ' Get_Columns_Name_Table_Name reaches the caller instead of being caught below.
        Dim str_Columns_Interlig_Fiber_Name As String = Get_Columns_Name_Table_Name(CO_Table_Project_Mat, 0, "", True, True)

        Dim Arr_Columns_Interlig_Fiber() As String = Split(str_Columns_Interlig_Fiber_Name, ",")

        Try
            If Id_Project > 0 Then
                'Montagem da query
                str_Query = "INSERT INTO " & Integracao.BD_Falcon.Replace("`", "") & ".`" & CO_Table_Project_Mat.Replace("`", "") & "`(" & str_Columns_Interlig_Fiber_Name & ") VALUES ("
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Objetivo: inserir a situação do projeto
    ''' </summary>
    Public Sub Insert_Prj_Situation(ByVal Id_Project As Double, ByVal Id_Situation_Project As Double, Optional ByVal Dt_Situation As Date = Nothing, Optional ByVal Observation As String = "")

        ' Follows the same flow as Insert_Situation_Project, but the row goes to CO_Table_Prj_Sit
        ' and the project id is written to `id_prj` rather than `id_projeto`. Sigla and descricao
        ' are still looked up in CO_Table_Situacao_Projeto by Id_Situation_Project.
        Dim str_Query As String = String.Empty

        Try
            ' Non-positive project ids return without touching the database.
            If Id_Project > 0 Then

                'Montagem da query
                str_Query = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Prj_Sit.Replace("`", "") & "` " & _
                            "SET " & _
                                "`dt_cadastro` = CURRENT_TIMESTAMP(), " & _
                                "`id_prj` = " & Id_Project & ", " & _
                                "`id_situacao_projeto` = " & Id_Situation_Project & ", " & _
                                "`sg_situacao_projeto` = '" & Set_String_MySql(Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Projeto, "`id`= " & Id_Situation_Project, "", Integracao.BD_Falcon.Replace("`", ""), False, False), False) & "', " & _
                                "`ds_situacao_projeto` = '" & Set_String_MySql(Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Projeto, "`id`= " & Id_Situation_Project, "", Integracao.BD_Falcon.Replace("`", ""), False, False), False) & "', " & _
                                "`observacao` = '" & Set_String_MySql(Observation, False) & "'"
                'Fim da Montagem da query

                'Verificar se foi informado um data superior a 1900-01-01 (datas vindas do vida que o usuário digitou)
                If Dt_Situation < "1900-01-01" Then
                    ' An omitted or pre-1900 Dt_Situation falls back to CURRENT_TIMESTAMP() on the
                    ' server.
                    str_Query += ", " & _
                                 "`dt_situacao` = CURRENT_TIMESTAMP()"
                Else
                    str_Query += ", " & _
                                "`dt_situacao` = '" & Set_Date_MySql(Dt_Situation, True) & "'"
                End If

                ' Called with the same empty arguments as in Insert_Situation_Project and appended
                ' with no separator.
                str_Query += Set_User_Table_Name("", "")

                'Iniciar transação
                Adodb_Connection.Execute("START TRANSACTION")

                ' An execution failure skips COMMIT and drops into the catch block, where both
                ' branches send ROLLBACK after showing the error.
                Adodb_Connection.Execute(str_Query)

                'Gravações no banco de dados
                Adodb_Connection.Execute("COMMIT")

            End If

        Catch ex As Exception
            'Mensagem de erro
            With Adodb_Connection
                ' ROLLBACK follows the modal message box, so the transaction stays open until the
                ' user closes it.
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
        End Try

    End Sub

    ''' <summary>
    ''' Objetivo: Inserir um ponto notável no projeto
    ''' </summary>
    ''' <param name="Id_Point_Notable">Id do ponto notável que será inserido</param>
    ''' <param name="Id_Project">Id do projeto ao qual será inserido o ponto notável</param>
    Public Sub Insert_Prj_Point_Notable(ByVal Id_Point_Notable As Double, ByVal Id_Project As Double, ByVal Id_Tipo_Prj_Movto_Item As Double, ByVal Id_Ordem As Double)

        Dim str_Query As String = String.Empty
        Dim bln_Insert As Boolean = False
        Dim str_Columns_Name_Default As String = String.Empty
        Dim str_Columns_Name_Project As String = String.Empty
        Dim str_Ordem_Cabo As String = String.Empty

        ' The user column name and the default column text are stripped of backticks and spaces,
        ' so they can later be removed from the source column list by plain text replacement.
        Dim Str_Sigla_Tabela As String = Get_User_Column_Name().Replace("`", "").Replace(" ", "")
        Dim Str_Titulo_Tabela As String = Get_Columns_Default().Replace("`", "").Replace(" ", "")

        Dim str_Sigla_Tipo_Movimentacao As String = String.Empty
        Dim str_Descricao_Tipo_Movimentacao As String = String.Empty

        Try
            ' The duplicate check looks for an active row (`ativo` = 1) in the project
            ' notable-point table with this point id. Id_Project is not part of the condition, so
            ' a point active in any project leads to the message below instead of an insert.
            If Not Valid_Registry_Table("`id`", CO_Table_Prj_Ponto_Notavel, "`" & CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Point_Notable & " AND `ativo` = 1", Integracao.BD_Falcon) Then

                'Tipo movimentação
                str_Sigla_Tipo_Movimentacao = Get_Value_Field_Table("`sigla`", "`" & CO_Table_Tipo_Prj_Movto_Item.Replace("`", ""), "`id` = " & Id_Tipo_Prj_Movto_Item, "", "", False, False)
                ' The movement type's sigla and descricao are fetched in two separate lookups by
                ' Id_Tipo_Prj_Movto_Item. The order description comes from the Vida database,
                ' using the table and id field held in Integration_Config_Other_Database.
                str_Descricao_Tipo_Movimentacao = Get_Value_Field_Table("`descricao`", "`" & CO_Table_Tipo_Prj_Movto_Item.Replace("`", ""), "`id` = " & Id_Tipo_Prj_Movto_Item, "", "", False, False)

                'Primeiro pegado a ordem que está cadastrado no banco Vida
                str_Ordem_Cabo = Get_Value_Field_Table("`descricao`", Integration_Config_Other_Database.DB_Vida_Table_Ordem.Replace("`", ""), Integration_Config_Other_Database.DB_Vida_Table_Field_Id_Order & " = " & Id_Ordem, "", Integracao.BD_Vida, False, False)


                'Montar as colunas que são usadas na query
                str_Columns_Name_Default = Get_Columns_Name(CO_Table_Ponto_Notavel, "")
                ' Replace removes plain substrings from the comma-joined source column list, so
                ' the user column, the default columns and ",id_antigo" drop out of what the
                ' SELECT copies. For a list ending in ",nome,id_antigo", only ",nome" remains.
                ' Because of the leading comma, id_antigo is removed only when it is not the first
                ' column.
                str_Columns_Name_Default = str_Columns_Name_Default.Replace(Str_Sigla_Tabela, "").Replace(Str_Titulo_Tabela, "").Replace(",id_antigo", "")

                ' The target column list is used whole, so its order has to line up position by
                ' position with the SELECT below. That order is: project id, movement type id,
                ' movement sigla, movement description, the copied source columns, order id, order
                ' description, then the default and user values.
                str_Columns_Name_Project = Get_Columns_Name(CO_Table_Prj_Ponto_Notavel, "")

                'Montagem da query
                str_Query = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Prj_Ponto_Notavel.Replace("`", "") & "` (" & _
                                str_Columns_Name_Project & ") " & _
                            "(SELECT " & _
                                "  " & Id_Project & ", " & _
                                "" & Id_Tipo_Prj_Movto_Item & ", " & _
                                "" & Set_String_MySql_Id(Id_Tipo_Prj_Movto_Item, str_Sigla_Tipo_Movimentacao, False) & ", " & _
                                "" & Set_String_MySql_Id(Id_Tipo_Prj_Movto_Item, str_Descricao_Tipo_Movimentacao, False) & ", " & _
                                "" & str_Columns_Name_Default & ", " & _
                                "" & Id_Ordem & ", " & _
                                "" & Set_String_MySql_Id(Id_Ordem, str_Ordem_Cabo, True) & _
                                Set_Values_Columns_Default(User_Table_Insert) & _
                                Set_User_Table_Name(User_Table_Insert, "") & _
                           "  FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel.Replace("`", "") & "` " & _
                           "WHERE " & _
                                "`id` = " & Id_Point_Notable & ")"

                'Iniciar transação
                Adodb_Connection.Execute("START TRANSACTION")
                ' INSERT ... SELECT copies the catalogue row whose `id` is Id_Point_Notable, with
                ' literal values placed around its columns. If no such row exists, the SELECT
                ' returns nothing and zero rows are inserted without an error, so COMMIT still
                ' runs.
                Adodb_Connection.Execute(str_Query)

                'Gravações no banco de dados
                Adodb_Connection.Execute("COMMIT")
            Else
                ' Reached when the active-row check finds a match; no statement is executed and no
                ' transaction is opened on this path.
                MessageBox.Show("Este registro de ponto notável já foi inserido nesse projeto!" & vbCrLf & "Tente outro registro!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            'Mensagem de erro
            With Adodb_Connection
                ' This ROLLBACK also runs when a lookup fails before START TRANSACTION was sent,
                ' in which case there is no open transaction for it to undo.
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
        End Try

    End Sub

    ''' <summary>
    ''' Objetivo: Inserir unidade seccionador ao projeto
    ''' </summary>
    ''' <param name="Id_Un_Seccionador">Id da unidade seccionador que será inserido</param>
    ''' <param name="Id_Project">Id do projeto ao qual será inserido o unidade seccionador</param>
    Public Sub Insert_Prj_Un_Seccionador(ByVal Id_Un_Seccionador As Double, ByVal Id_Project As Double, ByVal Id_Tipo_Prj_Movto_Item As Double, ByVal Id_Ordem As Double)

        ' Mirrors Insert_Prj_Point_Notable for sectioning units, reading from
        ' CO_Table_Un_Seccionador and writing to CO_Table_Prj_Un_Seccionador. It uses the same
        ' active-row check, the same movement-type and order lookups, and the same positional
        ' INSERT ... SELECT.
        Dim str_Query As String = String.Empty
        Dim str_Sigla_Tipo_Movimentacao As String = String.Empty
        Dim str_Descricao_Tipo_Movimentacao As String = String.Empty
        Dim str_Ordem_Cabo As String = String.Empty
        Dim str_Columns_Name_Default As String = String.Empty
        Dim str_Columns_Name_Project As String = String.Empty
        Dim str_Columns_Name_User As String = String.Empty
        Dim str_Sigla_Tipo_Prj_Movto_Item As String = String.Empty

        Dim str_Sigla_Tabela As String = Get_User_Column_Name().Replace("`", "").Replace(" ", "")
        Dim str_Titulo_Tabela As String = Get_Columns_Default().Replace("`", "").Replace(" ", "")

        Dim bln_Insert As Boolean = False

        Try
            ' As with notable points, the check filters only by the unit id and `ativo` = 1, not
            ' by Id_Project.
            If Not Valid_Registry_Table("`id`", CO_Table_Prj_Un_Seccionador, "`" & CO_Column_Id_Un_Seccionador.Replace("`", "") & "` = " & Id_Un_Seccionador & " AND `ativo` = 1", Integracao.BD_Falcon) Then

                'Tipo movimentação
                str_Sigla_Tipo_Movimentacao = Get_Value_Field_Table("`sigla`", "`" & CO_Table_Tipo_Prj_Movto_Item.Replace("`", ""), "`id` = " & Id_Tipo_Prj_Movto_Item, "", "", False, False)
                str_Descricao_Tipo_Movimentacao = Get_Value_Field_Table("`descricao`", "`" & CO_Table_Tipo_Prj_Movto_Item.Replace("`", ""), "`id` = " & Id_Tipo_Prj_Movto_Item, "", "", False, False)

                'Primeiro pegado a ordem que está cadastrado no banco Vida
                str_Ordem_Cabo = Get_Value_Field_Table("`descricao`", Integration_Config_Other_Database.DB_Vida_Table_Ordem.Replace("`", ""), Integration_Config_Other_Database.DB_Vida_Table_Field_Id_Order & " = " & Id_Ordem, "", Integracao.BD_Vida, False, False)


                'Montar as colunas que são usadas na query
                str_Columns_Name_Default = Get_Columns_Name(CO_Table_Un_Seccionador, "")
                ' Applies the same substring stripping as for notable points to the
                ' sectioning-unit source columns, including the first-column caveat for
                ' ",id_antigo".
                str_Columns_Name_Default = str_Columns_Name_Default.Replace(str_Sigla_Tabela, "").Replace(str_Titulo_Tabela, "").Replace(",id_antigo", "")

                ' The target column order must match the positional SELECT list built below.
                str_Columns_Name_Project = Get_Columns_Name(CO_Table_Prj_Un_Seccionador, "")

                'Iniciar transação
                Adodb_Connection.Execute("START TRANSACTION")

                'Montagem da query
                str_Query = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Prj_Un_Seccionador.Replace("`", "") & "` (" & _
                                str_Columns_Name_Project & ") " & _
                            "(SELECT " & _
                                "  " & Id_Project & ", " & _
                                "" & Id_Tipo_Prj_Movto_Item & ", " & _
                                "" & Set_String_MySql_Id(Id_Tipo_Prj_Movto_Item, str_Sigla_Tipo_Movimentacao, False) & ", " & _
                                "" & Set_String_MySql_Id(Id_Tipo_Prj_Movto_Item, str_Descricao_Tipo_Movimentacao, False) & ", " & _
                                "" & str_Columns_Name_Default & ", " & _
                                "" & Id_Ordem & ", " & _
                                "" & Set_String_MySql_Id(Id_Ordem, str_Ordem_Cabo, True) & _
                                Set_Values_Columns_Default(User_Table_Insert) & _
                                Set_User_Table_Name(User_Table_Insert, "") & _
                           "  FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Seccionador.Replace("`", "") & "` " & _
                           "WHERE " & _
                                "`id` = " & Id_Un_Seccionador & ")"

                ' START TRANSACTION was sent before the query string was assembled, unlike the
                ' notable-point routine. An exception during assembly therefore leaves a
                ' transaction open, and the catch block's ROLLBACK closes it.
                Adodb_Connection.Execute(str_Query)

                'Gravações no banco de dados
                Adodb_Connection.Execute("COMMIT")
            Else
                ' Reached when an active row for this unit already exists; no transaction has been
                ' opened on this path.
                MessageBox.Show("Este registro de unidade seccionador já foi inserido nesse projeto!" & vbCrLf & "Tente outro registro!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            'Mensagem de erro
            With Adodb_Connection
                ' Error reporting matches the other routines: the last provider error if there is
                ' one, otherwise the .NET message, then ROLLBACK.
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With
        End Try

    End Sub

End Module
