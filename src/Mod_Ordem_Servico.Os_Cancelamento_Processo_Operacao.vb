' Records two service-order events in the MySQL database through the shared ADODB connection: a
' cancellation, and an operation process with its teams and team members. Both functions follow
' the same path. They check required controls with TestarCampos and open a transaction. They build
' an INSERT ... SET statement from form controls matched by normalized name, execute it and write
' the new auto-increment id back into the first control. They then record the order's new
' situation and update the order before COMMIT. An exception inside the Try block rolls back,
' shows a message box and returns False.
Imports Falcon_Dic.Mod_Sistema
Imports Falcon_Dic.Clas_Pad_Pesq
Imports Falcon_Dic.Mod_Criptografia
Imports ADODB
Imports System.Windows.Forms
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Mod_Hand
Imports System.Drawing
Imports GemBox.Spreadsheet
Imports TatukGIS.NDK
Imports System.Runtime.InteropServices

Partial Public Module Mod_Ordem_Servico

    '*** Chaves Primária das tabelas de Iportação (BD_Falcon_Opera) ***

#Region "Chaves Primária das tabelas de Iportação (BD_Falcon_Opera)"

#End Region

#Region "Insert Os Cancelamento"

    ''' <summary>
    ''' Returns True only after the cancellation row, the situation record and both order updates
    ''' have run and COMMIT has executed. Values come from pCampos, read by normalized control name,
    ''' while pCampos_Obrigatorios is used only for the filled-in check. When that check fails, it
    ''' returns False without touching the database.
    ''' </summary>
    Public Function Insert_Os_Cancelamento(ByRef pCampos() As Control,
                                           ByRef pCampos_Obrigatorios() As Control) As Boolean

        '-----------------------------------------------------------------------------------
        ' Insere um novo registro na tabela Os_Cancelamento
        '-----------------------------------------------------------------------------------

        Dim iint_Id As Integer = 0

        ' These are positions in pCampos, not column indexes. The later CType casts to TextBox
        ' read by these indexes, so the new-id text box must be at 0, the order id at 1 and the
        ' sub-order id at 2.
        Dim iint_Id_Os As Integer = 1

        Dim iint_Id_Os_Sub As Integer = 2

        ' The new id is read as Double and assigned straight to the id text box's Text.
        Dim idbl_Id As Double = 0

        ' If pCampos has no dt_cancelamento picker, this stays at the DateTime default, and that
        ' default is what Update_OS_Dt_Cancelamento receives.
        Dim idtm_Data As DateTime = Nothing

        Dim istr_CampoNomeAcertado As String = ""

        ' An empty string means every required control passed; any other text is shown to the user
        ' as it is.
        Dim istr_Erros As String = TestarCampos(pCampos_Obrigatorios)

        Dim istr_SQL As String = ""

        If istr_Erros.Length > 0 Then

            MessageBox.Show(istr_Erros, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Return False

        End If

        ' The statements run between START TRANSACTION and COMMIT in this block are the ones the
        ' ROLLBACK in the Catch undoes.
        Try

            'Início transação
            Adodb_Connection.Execute("START TRANSACTION")

            ' dt_cadastro comes first with no leading comma, so every pair a recognised control
            ' appends can start with ", ".
            istr_SQL = "INSERT INTO " & Integracao.BD_Falcon & "." & istrTabela_Os_Cancelamento & " SET "

            istr_SQL &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"

            '......................................................................................
            ' Monta o cabeçalho

            For Each lctl_Campo As Control In pCampos

                ' Matching uses the normalized, lower-cased control name. Controls whose names
                ' match none of the listed columns are ignored, and so are controls that are
                ' neither DateTimePicker nor TextBox.
                istr_CampoNomeAcertado = Normaliza_Campo_Normal(lctl_Campo.Name.ToString())

                If TypeOf lctl_Campo Is DateTimePicker Then

                    ' Data de cancelamento

                    If istr_CampoNomeAcertado.ToLower() = "dt_cancelamento" Then

                        ' Kept in idtm_Data because the same date is later written to the order
                        ' through Update_OS_Dt_Cancelamento.
                        idtm_Data = CType(lctl_Campo, DateTimePicker).Value

                        ' The formatted date from Set_Date_MySql is wrapped in single quotes as a
                        ' SQL literal.
                        istr_SQL &= ", `" & istr_CampoNomeAcertado & "` = '" & Set_Date_MySql(idtm_Data, True) & "'"

                    End If

                ElseIf TypeOf lctl_Campo Is TextBox Then

                    ' Os

                    If istr_CampoNomeAcertado.ToLower() = "id_os" Then

                        ' IIf evaluates all its arguments. The inner IIf turns non-numeric text
                        ' into 0, and the outer one writes the raw text only when that value is
                        ' above 0, otherwise SQL NULL. Example: "57" gives `id_os` = 57, while "",
                        ' "abc" or "0" give `id_os` = NULL.
                        istr_SQL &= ", `" & istr_CampoNomeAcertado & "` = " &
                                    IIf(IIf(IsNumeric(CType(lctl_Campo, System.Windows.Forms.TextBox).Text),
                                            CType(lctl_Campo, System.Windows.Forms.TextBox).Text, 0) > 0,
                                            CType(lctl_Campo, System.Windows.Forms.TextBox).Text, "NULL")


                        ' Sub_Os

                    ElseIf istr_CampoNomeAcertado.ToLower() = "id_os_sub" Then

                        ' Same rule as id_os: a positive number is written unquoted, and anything
                        ' else becomes NULL.
                        istr_SQL &= ", `" & istr_CampoNomeAcertado & "` = " &
                                    IIf(IIf(IsNumeric(CType(lctl_Campo, System.Windows.Forms.TextBox).Text),
                                            CType(lctl_Campo, System.Windows.Forms.TextBox).Text, 0) > 0,
                                            CType(lctl_Campo, System.Windows.Forms.TextBox).Text, "NULL")

                    ElseIf istr_CampoNomeAcertado.ToLower = "id_tipo_motivo_cancelamento" Then

                        'Tipo_Motivo_cancelamento

                        istr_SQL &= ", `id" & istr_CampoNomeAcertado.Replace("id", "") & "` = " &
                                    IIf(IIf(IsNumeric(CType(lctl_Campo, System.Windows.Forms.TextBox).Text),
                                            CType(lctl_Campo, System.Windows.Forms.TextBox).Text, 0) > 0,
                                            CType(lctl_Campo, System.Windows.Forms.TextBox).Text, "NULL")


                        ' One control fills two columns. The id column just above is named by
                        ' putting "id" back in front of the name with every "id" removed, so
                        ' id_tipo_motivo_cancelamento keeps its name. This line writes the ds_
                        ' partner, ds_tipo_motivo_cancelamento, using the `descricao` found by
                        ' `id` in the table that Get_Table_Name returns for the control name.
                        ' Non-numeric text is looked up as 0, and Set_String_MySql_Id gets both
                        ' the id and that text.
                        istr_SQL &= ", `ds" & istr_CampoNomeAcertado.Replace("id", "") & "` = " &
                                    Set_String_MySql_Id(CDbl(IIf(IsNumeric(CType(lctl_Campo, System.Windows.Forms.TextBox).Text),
                                                                 CType(lctl_Campo, System.Windows.Forms.TextBox).Text, 0)),
                                                        CStr(GetValorCampoTabela("`descricao`",
                                                                                 Integracao.BD_Falcon & "." & Get_Table_Name(CType(lctl_Campo, System.Windows.Forms.TextBox).Name.ToString()),
                                                                                 CStr("`id` = " & IIf(IsNumeric(CType(lctl_Campo, System.Windows.Forms.TextBox).Text),
                                                                                                      CType(lctl_Campo, System.Windows.Forms.TextBox).Text, 0)),
                                                                                 "",
                                                                                 True)),
                                                        False)

                        'Observacao 

                    ElseIf istr_CampoNomeAcertado.ToLower() = "observacao" Then

                        ' The observation text goes through Set_String_MySql before being wrapped
                        ' in single quotes.
                        istr_SQL &= ", `" & istr_CampoNomeAcertado & "` = '" &
                                     Set_String_MySql(CType(lctl_Campo, System.Windows.Forms.TextBox).Text, False) & "'"

                    End If

                End If

            Next lctl_Campo

            '......................................................................................

            ' Usuário de criação
            '......................................................................................

            istr_SQL &= Set_User_Table_Name("", "")

            ' The statement runs only after every control has been visited, so it is a single
            ' INSERT; a failure here goes straight to the Catch.
            Adodb_Connection.Execute(istr_SQL)

            '......................................................................................

            ' Recebe a última chave auto-increment

            idbl_Id = Get_Last_Insert_ID(istrTabela_Os_Cancelamento, Integracao.BD_Falcon)

            ' Insere o Id na caixa de texto do Id

            CType(pCampos(iint_Id), System.Windows.Forms.TextBox).Text = idbl_Id

            ' The situation record and both updates below take the order id as Double and the
            ' sub-order id as Int64, read from pCampos(1) and pCampos(2). Here non-numeric text
            ' becomes 0, whereas the INSERT above wrote NULL. The cancelled-order and
            ' cancelled-sub-order situation constants give the new state.
            Insert_OS_Situacao(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text),
                                                    CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text, 0)),
                               Convert.ToInt64(IIf(IsNumeric(CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text),
                                                   CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text, 0)),
                               iint_Tipo_Situacao_Os_Cancelada,
                               iint_Tipo_Situacao_Sub_Os_Cancelada)

            ' Atualiza Os

            Update_Os_Tipo_Situacao_Os_Tipo_Situacao_Sub_Os(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text),
                                                                                 CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text, 0)),
                                                            Convert.ToInt64(IIf(IsNumeric(CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text),
                                                                                CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text, 0)),
                                                           iint_Tipo_Situacao_Os_Cancelada,
                                                           iint_Tipo_Situacao_Sub_Os_Cancelada,
                                                           "Cancelar")

            ' Receives idtm_Data: the date from the dt_cancelamento picker, or the DateTime
            ' default when that picker was absent.
            Update_OS_Dt_Cancelamento(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text),
                                                           CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text, 0)),
                                      Convert.ToInt64(IIf(IsNumeric(CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text),
                                                          CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text, 0)),
                                      idtm_Data)

            'Commit transaction

            Adodb_Connection.Execute("COMMIT")

            ' True is reached only when COMMIT executed without throwing.
            Return True

        Catch lExcep As Exception

            With Adodb_Connection

                ' When the connection's Errors collection holds provider errors, the last one's
                ' description is shown instead of the .NET exception message. Both branches roll
                ' back.
                If .Errors.Count > 0 Then

                    MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString(), Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    'Rollback transaction

                    Adodb_Connection.Execute("ROLLBACK")

                Else

                    ' Used when the connection's Errors collection is empty, so the exception's
                    ' own message is shown.
                    MessageBox.Show("Erro: " & lExcep.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Adodb_Connection.Execute("ROLLBACK")

                End If

            End With

            ' Callers get False both for validation failures and for rolled-back work; the reason
            ' has already been shown in a message box.
            Return False

        End Try

    End Function

#End Region

#Region "Insert Processo Operação"

    ''' <summary>
    ''' Creates an operation process for one order and sub-order, plus a Processo_Os link row. It
    ''' adds one team row per checked item in pListView_Equipe and one member row per member of each
    ''' such team, then marks the order as in operation. Returns True after COMMIT, and False on
    ''' validation failure or after rollback.
    ''' </summary>
    Public Function Insert_Processo_Operacao(ByRef pCampos() As Control,
                                             ByRef pListView_Equipe As ListView) As Boolean

        '-------------------------------------------------------------------------------
        ' Insere um novo registro na tabela Processo_Operacao
        '-------------------------------------------------------------------------------

        Dim iint_Id As Integer = 0

        ' As in the cancellation insert, pCampos(0) must be the text box that receives the new id,
        ' pCampos(1) the order id and pCampos(2) the sub-order id.
        Dim iint_Id_Os As Integer = 1

        Dim iint_Id_Os_Sub As Integer = 2

        Dim idtm_Data As DateTime = Nothing

        Dim istr_CampoNomeAcertado As String = ""

        ' Only these three positional controls are validated; the date and observation controls
        ' are not checked.
        Dim istr_Erros As String = TestarCampos(
                                                New Control() {pCampos(iint_Id),
                                                               pCampos(iint_Id_Os),
                                                               pCampos(iint_Id_Os_Sub)}
                                                )

        Dim idbl_Id As Double = 0

        ' Holds the auto-increment id of the team row just inserted, which every member row of
        ' that team references.
        Dim idbl_Id_Processo_Equipe As Double = 0

        Dim idbl_Id_Equipe As Double = 0

        Dim istr_Sg_Equipe As String = ""

        Dim istr_Ds_Equipe As String = ""

        ' Reassigned for each checked team with the members found for that team's id.
        Dim lListEquipeColaborador As List(Of Clas_Equipe_Colaborador) = Nothing


        Dim istr_SQL As String = ""

        If istr_Erros.Length > 0 Then

            MessageBox.Show(istr_Erros, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Return False

        End If

        Try

            ' Called before the transaction opens. The member rows written later are taken from
            ' Mod_Equipe_Colaborador.Dados_Equipe_Colaborador, filtered by team id.
            Init_Equipe_Colaborador()

            lListEquipeColaborador = Nothing

            'Início transação
            Adodb_Connection.Execute("START TRANSACTION")

            ' Only dt_processo and observacao come from the controls here; the order and sub-order
            ' ids go into the separate Processo_Os row below.
            istr_SQL = "INSERT INTO " & Integracao.BD_Falcon & "." & istrTabela_Processo_Operacao & " SET "

            istr_SQL &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"

            '......................................................................................
            ' Monta o cabeçalho

            For Each lctl_Campo As Control In pCampos

                istr_CampoNomeAcertado = Normaliza_Campo_Normal(lctl_Campo.Name.ToString())

                If TypeOf lctl_Campo Is DateTimePicker Then

                    ' Data do processo

                    If istr_CampoNomeAcertado.ToLower() = "dt_processo" Then

                        ' The same date is reused for dt_processo_os and for every member row's
                        ' dt_processo_col.
                        idtm_Data = CType(lctl_Campo, DateTimePicker).Value

                        istr_SQL &= ", `" & istr_CampoNomeAcertado & "` = '" & Set_Date_MySql(idtm_Data, True) & "'"

                    End If

                ElseIf TypeOf lctl_Campo Is TextBox Then

                    ' Processo_Operacao Observacao 

                    If istr_CampoNomeAcertado.ToLower() = "observacao" Then

                        ' Observation text is escaped with Set_String_MySql and quoted; other
                        ' TextBox controls add nothing to this INSERT.
                        istr_SQL &= ", `" & istr_CampoNomeAcertado & "` = '" &
                                     Set_String_MySql(CType(lctl_Campo, System.Windows.Forms.TextBox).Text, False) & "'"

                    End If

                End If

            Next lctl_Campo

            '......................................................................................
            ' Usuário de criação
            '......................................................................................

            istr_SQL &= Set_User_Table_Name("", "")

            ' Must run before Get_Last_Insert_ID, whose result every child row below references.
            Adodb_Connection.Execute(istr_SQL)

            '......................................................................................

            ' Recebe a última chave auto-increment

            idbl_Id = Get_Last_Insert_ID(istrTabela_Processo_Operacao, Integracao.BD_Falcon)

            ' Insere o Id na caixa de texto do Id

            CType(pCampos(iint_Id), System.Windows.Forms.TextBox).Text = idbl_Id

            '......................................................................................
            ' Processo Os

            If idbl_Id > 0 Then

                ' Monta o cabeçalho

                istr_SQL = "INSERT INTO " & Integracao.BD_Falcon & "." & istrTabela_Processo_Os & " SET "

                ' This block runs only when a positive id came back. Otherwise no link, team or
                ' member rows are written, but the situation record and order update after the
                ' block still run.
                istr_SQL &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"

                ' Links the order to the operation row just created.
                istr_SQL &= ", `id_processo_operacao` = " & idbl_Id

                istr_SQL &= ", `dt_processo_os` = '" & Set_Date_MySql(idtm_Data, True) & "'"

                ' Unlike the cancellation insert, non-numeric order and sub-order ids are written
                ' here as 0 rather than NULL.
                istr_SQL &= ", `id_os` = " & Convert.ToDouble(IIf(IsNumeric(CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text),
                                                                  CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text, 0))

                istr_SQL &= ", `id_os_sub` = " & Convert.ToDouble(IIf(IsNumeric(CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text),
                                                                      CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text, 0))

                ' Usuário de criação

                istr_SQL &= Set_User_Table_Name("", "")

                ' Executa

                Adodb_Connection.Execute(istr_SQL)

                ' Processo_Equipe -------------------------------------------------------------------

                Dim liItemEquipe As ListView.CheckedListViewItemCollection = pListView_Equipe.CheckedItems


                ' Only checked items count. Each item's Name carries the team id, and items whose
                ' Name is not numeric are skipped without error.
                If liItemEquipe.Count > 0 Then


                    For li As Integer = 0 To liItemEquipe.Count - 1

                        ' Pega o Id da Equipe

                        If IsNumeric(liItemEquipe(li).Name.ToString()) Then

                            idbl_Id_Equipe = Convert.ToDouble(liItemEquipe(li).Name.ToString())

                            ' The team code and description are looked up by the same id in the
                            ' Equipe table and copied into the team row and into every member row
                            ' of that team.
                            istr_Sg_Equipe = GetValorCampoTabela("`sigla`",
                                                                  Integracao.BD_Falcon & "." & istrTabela_Equipe,
                                                                  "`id` = " & idbl_Id_Equipe,
                                                                  "",
                                                                  True)

                            istr_Ds_Equipe = GetValorCampoTabela("`descricao`",
                                                                  Integracao.BD_Falcon & "." & istrTabela_Equipe,
                                                                  "`id` = " & idbl_Id_Equipe,
                                                                  "",
                                                                  True)


                            ' Monta o cabeçalho

                            istr_SQL = "INSERT INTO " & Integracao.BD_Falcon & "." & istrTabela_Processo_Equipe & " SET "

                            istr_SQL &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"

                            istr_SQL &= ", `id_processo_operacao` = " & idbl_Id

                            istr_SQL &= ", `id_equipe` = " & idbl_Id_Equipe
                            ' Set_String_MySql_Id gets the team id along with the text, and its
                            ' result is appended without added quotes. The Set_String_MySql values
                            ' below are wrapped in single quotes instead.
                            istr_SQL &= ", `sg_equipe` = " & Set_String_MySql_Id(idbl_Id_Equipe, istr_Sg_Equipe, False)
                            istr_SQL &= ", `ds_equipe` = " & Set_String_MySql_Id(idbl_Id_Equipe, istr_Ds_Equipe, False)

                            ' Usuário de criação

                            istr_SQL &= Set_User_Table_Name("", "")

                            ' The team row's id is read right after this INSERT and before any
                            ' member row is written, then kept in idbl_Id_Processo_Equipe.
                            Adodb_Connection.Execute(istr_SQL)

                            ' Pega a última chave inserida

                            idbl_Id_Processo_Equipe = Get_Last_Insert_ID(istrTabela_Processo_Equipe, Integracao.BD_Falcon)

                            '......................................................................

                            ' Processo_Equipe_Colaborador -------------------------------------------------------------------

                            lListEquipeColaborador = Mod_Equipe_Colaborador.Dados_Equipe_Colaborador.FindAll(
                                                                                                       Function(Reg As Clas_Equipe_Colaborador)
                                                                                                           ' FindAll runs immediately, so the lambda sees the
                                                                                                           ' current team's idbl_Id_Equipe. A team with no
                                                                                                           ' members gives an empty list and no member rows.
                                                                                                           Return Reg.idbl_Id_Equipe = idbl_Id_Equipe
                                                                                                       End Function)

                            For Each lEquipeColaborador As Clas_Equipe_Colaborador In lListEquipeColaborador

                                ' Inclui o colaborador

                                ' Monta o cabeçalho

                                istr_SQL = "INSERT INTO " & Integracao.BD_Falcon & "." & istrTabela_Processo_Equipe_Col & " SET "

                                ' Each member row references both its team row and the operation,
                                ' and repeats the team code and description.
                                istr_SQL &= "  `id_processo_equipe` = " & idbl_Id_Processo_Equipe

                                istr_SQL &= ", `id_processo_operacao` = " & idbl_Id
                                istr_SQL &= ", `id_equipe` = " & idbl_Id_Equipe
                                istr_SQL &= ", `sg_equipe` = " & Set_String_MySql_Id(idbl_Id_Equipe, istr_Sg_Equipe, False)
                                istr_SQL &= ", `ds_equipe` = " & Set_String_MySql_Id(idbl_Id_Equipe, istr_Ds_Equipe, False)

                                ' Same date as the operation, in the same quoted format.
                                istr_SQL &= ", `dt_processo_col` = '" & Set_Date_MySql(idtm_Data, True) & "'"
                                ' The collaborator id is written unquoted; the code and name are
                                ' escaped with Set_String_MySql and quoted.
                                istr_SQL &= ", `id_colaborador` = " & lEquipeColaborador.idbl_Id_Colaborador
                                istr_SQL &= ", `sg_colaborador` = '" & Set_String_MySql(lEquipeColaborador.istr_Sg_Colaborador, False) & "'"
                                istr_SQL &= ", `ds_colaborador` = '" & Set_String_MySql(lEquipeColaborador.istr_Ds_Colaborador, False) & "'"

                                ' Data do Cadastro

                                istr_SQL &= ", `dt_cadastro` = CURRENT_TIMESTAMP()"

                                '......................................................................................
                                ' Usuário de criação
                                '......................................................................................

                                istr_SQL &= Set_User_Table_Name("", "")

                                ' Executa

                                Adodb_Connection.Execute(istr_SQL)

                            Next lEquipeColaborador

                            '......................................................................

                        End If

                    Next

                End If

            End If

            '......................................................................................

            Insert_OS_Situacao(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text),
                                                    CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text, 0)),
                               Convert.ToInt64(IIf(IsNumeric(CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text),
                                                   CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text, 0)),
                               iint_Tipo_Situacao_Os_Incluida,
                               iint_Tipo_Situacao_Sub_Os_Em_Operacao)

            ' Atualiza Os

            Update_Os_Tipo_Situacao_Os_Tipo_Situacao_Sub_Os(Convert.ToDouble(IIf(IsNumeric(CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text),
                                                                                 CType(pCampos(iint_Id_Os), System.Windows.Forms.TextBox).Text, 0)),
                                                            Convert.ToInt64(IIf(IsNumeric(CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text),
                                                                                CType(pCampos(iint_Id_Os_Sub), System.Windows.Forms.TextBox).Text, 0)),
                                                            iint_Tipo_Situacao_Os_Incluida,
                                                            iint_Tipo_Situacao_Sub_Os_Em_Operacao, "Em_Operacao")

            'Commit transaction

            Adodb_Connection.Execute("COMMIT")

            ' COMMIT runs once, after all team and member rows, the situation record (order
            ' included, sub-order in operation) and the order update with "Em_Operacao".
            Return True

        Catch lExcep As Exception

            With Adodb_Connection

                If .Errors.Count > 0 Then

                    ' As in the cancellation insert, the last ADO error's description is preferred
                    ' over the exception message.
                    MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString(), Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    'Rollback transaction

                    Adodb_Connection.Execute("ROLLBACK")


                    ' After ROLLBACK, this asks for AUTO_INCREMENT = 1 on the operation table.
                    ' MySQL raises a value that is not above the largest existing id to the next
                    ' free one, so ids used by the rolled-back insert can be handed out again.
                    ' This happens only in this branch.
                    Adodb_Connection.Execute("ALTER TABLE " & Integracao.BD_Falcon & "." & istrTabela_Processo_Operacao & " AUTO_INCREMENT = 1")

                Else

                    ' On this path the operation table's auto-increment counter is left as it is.
                    MessageBox.Show("Erro: " & lExcep.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Adodb_Connection.Execute("ROLLBACK")

                End If

            End With

            ' False for both validation failure and rollback; the message box has already
            ' explained which.
            Return False

        End Try

    End Function

#End Region

End Module
