' Records vehicle kilometre movements per operation and builds the SQL filters, list loads and
' lookups that vehicle, team, collaborator and sector screens use. Insert_Processo_Veiculo_Mov
' writes a movement row with copied vehicle and movement-type labels. In the same transaction it
' calls Set_Processo_Veiculo_Grid, which keeps one summary row per vehicle holding the latest
' process, kilometre reading and movement type. Get_Processo_Veiculo_Grid and
' Get_Regra_Processo_Veiculo_Grid read that summary back to find the next expected movement type.
' The criterion builders return SQL fragments that assume the caller's query aliases the vehicle
' table as `lvw`.
Imports System.Windows.Forms
Imports System.Drawing
Imports ADODB
Imports Microsoft.VisualBasic
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_Main.Integracao
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Pad_Pesq
Imports Falcon_Sup.Mod_Head

Partial Public Module Mod_Ordem_Servico

#Region "Cadastro das Equipes"

    ''' <summary>
    ''' Builds an EXISTS filter that keeps vehicles with an active team link (`situacao` = 1),
    ''' narrowed to the chosen teams. Checked items take priority; selected items are used only when
    ''' nothing is checked. Each item's Name must hold the numeric team id. Non-numeric or
    ''' non-positive names are skipped, so names "3", "x", "7" give "IN(3,7)". When nothing valid is
    ''' chosen, the filter only requires some active team link.
    ''' </summary>
    Public Function Get_Criterio_Processo_Equipe(ByRef pListView_Processo_Equipe As ListView) As String
        Dim lngId_Processo_Equipe As Double = 0
        Dim strListView_Processo_Equipe As String = ""
        Dim strCriterio As String = ""

        With pListView_Processo_Equipe
            If .CheckedItems.Count > 0 Then
                For X As Integer = 0 To .CheckedItems.Count - 1
                    ' IIf evaluates both branches, but here both are plain values, so a
                    ' non-numeric Name just falls back to 0 and is dropped below.
                    lngId_Processo_Equipe = Convert.ToDouble(IIf(IsNumeric(.CheckedItems(X).Name.ToString), .CheckedItems(X).Name.ToString, 0))

                    If lngId_Processo_Equipe > 0 Then
                        strListView_Processo_Equipe &= IIf(strListView_Processo_Equipe.Trim <> "", ",", "") & lngId_Processo_Equipe
                    End If
                Next
            ElseIf .SelectedItems.Count > 0 Then
                For X As Integer = 0 To .SelectedItems.Count - 1
                    lngId_Processo_Equipe = Convert.ToDouble(IIf(IsNumeric(.SelectedItems(X).Name.ToString), .SelectedItems(X).Name.ToString, 0))

                    If lngId_Processo_Equipe > 0 Then
                        strListView_Processo_Equipe &= IIf(strListView_Processo_Equipe.Trim <> "", ",", "") & lngId_Processo_Equipe
                    End If
                Next
            End If
        End With

        If strListView_Processo_Equipe.Trim <> "" Then
            ' The subquery correlates on `lvw`.`id`, so the caller's SELECT must alias its vehicle
            ' table `lvw`.
            strCriterio = "EXISTS (SELECT 1 FROM " & BD_Falcon & "." & istrTabela_Processo_Equipe_Vei & " `pev` WHERE `pev`.`id_veiculo` = `lvw`.`id` AND `pev`.`situacao` = 1 AND `id_equipe` IN(" & strListView_Processo_Equipe & "))"
        Else
            strCriterio = "EXISTS (SELECT 1 FROM " & BD_Falcon & "." & istrTabela_Processo_Equipe_Vei & " `pev` WHERE `pev`.`id_veiculo` = `lvw`.`id` AND `pev`.`situacao` = 1)"
        End If

        Return strCriterio
    End Function

    Public Function Get_Criterio_ListView_Existe_Processo_Veiculo() As String
        Dim strCriterio As String = ""

        ' Same correlated subquery as the team filter without the team list. The caller's query
        ' must also expose the alias `lvw`.
        strCriterio = "EXISTS (SELECT 1 FROM " & BD_Falcon & "." & istrTabela_Processo_Equipe_Vei & " `pev` WHERE `pev`.`id_veiculo` = `lvw`.`id` AND `pev`.`situacao` = 1)"

        Return strCriterio
    End Function

    ''' <summary>
    ''' Saves one kilometre movement and refreshes the vehicle's summary row. It returns True and
    ''' writes nothing when the vehicle id or movement type id is not positive. It returns False
    ''' after showing a message box when any step fails.
    ''' </summary>
    Public Function Insert_Processo_Veiculo_Mov(ByVal pId_Processo_Operacao As Double, ByVal pId_Veiculo As Double, ByVal pDt_Processo_Vei_Mov As Date, ByVal pId_Tipo_Km_Movimento As Double, ByVal pKm As Integer, ByVal pKm_Anterior As Integer) As Boolean
        Dim strQuery As String = ""
        Dim strSg_Veiculo As String = ""
        Dim strDs_Veiculo As String = ""
        Dim strSg_Tipo_Km_Movimento As String = ""
        Dim strDs_Tipo_Km_Movimento As String = ""

        Try
            If pId_Veiculo > 0 And pId_Tipo_Km_Movimento > 0 Then
                ' Vehicle and movement-type labels are read before the transaction opens and
                ' stored with the row, so the movement keeps the text it had when recorded.
                strSg_Veiculo = CStr(GetValorCampoTabela("`sigla`", BD_Falcon & "." & istrTabela_Veiculo, "`id` = " & pId_Veiculo, "", False))
                strDs_Veiculo = CStr(GetValorCampoTabela("`descricao`", BD_Falcon & "." & istrTabela_Veiculo, "`id` = " & pId_Veiculo, "", False))

                strSg_Tipo_Km_Movimento = CStr(GetValorCampoTabela("sigla", BD_Falcon & "." & istrTabela_Tipo_Km_Movimento, "`id` = " & pId_Tipo_Km_Movimento, "", False))
                strDs_Tipo_Km_Movimento = CStr(GetValorCampoTabela("descricao", BD_Falcon & "." & istrTabela_Tipo_Km_Movimento, "`id` = " & pId_Tipo_Km_Movimento, "", False))

                ' The insert and the summary-row write share this transaction. A failure in either
                ' reaches the Catch before COMMIT and is rolled back there.
                Adodb_Connection.Execute("START TRANSACTION")

                strQuery = "INSERT INTO " & BD_Falcon & "." & istrTabela_Processo_Veiculo_Mov & " SET "
                strQuery &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                strQuery &= ", `id_processo_operacao` = " & pId_Processo_Operacao
                strQuery &= ", `id_veiculo` = " & pId_Veiculo
                strQuery &= ", `sg_veiculo` = " & Set_String_MySql_Id(pId_Veiculo, strSg_Veiculo, True)
                strQuery &= ", `ds_veiculo` = " & Set_String_MySql_Id(pId_Veiculo, strDs_Veiculo, True)
                strQuery &= ", `dt_processo_vei_mov` = '" & Set_Date_MySql(pDt_Processo_Vei_Mov, True) & "'"

                strQuery &= ", `id_tipo_km_movimento` = " & pId_Tipo_Km_Movimento
                strQuery &= ", `sg_tipo_km_movimento` = " & Set_String_MySql_Id(pId_Tipo_Km_Movimento, strSg_Tipo_Km_Movimento, True)
                strQuery &= ", `ds_tipo_km_movimento` = " & Set_String_MySql_Id(pId_Tipo_Km_Movimento, strDs_Tipo_Km_Movimento, True)

                strQuery &= ", `km` = " & pKm
                strQuery &= ", `km_anterior` = " & pKm_Anterior
                ' Arithmetic binds tighter than &, so the difference is computed first. For
                ' example, km 15230 with a previous reading of 15100 stores 130.
                strQuery &= ", `km_total` = " & pKm - pKm_Anterior

                strQuery &= ", `ativo` = 1"
                strQuery &= Set_User_Table_Name("", "")

                Adodb_Connection.Execute(strQuery)

                'insere o processo/veículo
                Call Set_Processo_Veiculo_Grid(pId_Veiculo, pId_Processo_Operacao, pId_Tipo_Km_Movimento, pKm)

                Adodb_Connection.Execute("COMMIT")
            End If

            Insert_Processo_Veiculo_Mov = True
        Catch ex As Exception
            With Adodb_Connection
                ' When ADO reports provider errors, the last one is shown, as it carries the
                ' server's message. Other exceptions show the .NET message.
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                    ' After the rollback, the table's auto-increment counter is set back to 1.
                    ' MySQL raises a value below the current maximum id to that maximum plus one.
                    Adodb_Connection.Execute("ALTER TABLE " & BD_Falcon & "." & istrTabela_Processo_Veiculo_Mov & " AUTO_INCREMENT = 1")
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Adodb_Connection.Execute("ROLLBACK")
                End If
            End With

            Insert_Processo_Veiculo_Mov = False
        End Try
    End Function

    Public Function Get_Criterio_Id_Veiculo(ByVal pId_Veiculo As Double) As String
        Dim strCriterio As String = ""

        strCriterio = "`id_veiculo` = " & pId_Veiculo

        Return strCriterio
    End Function

    Public Function Get_Criterio_Id_Equipe(ByVal pId_Equipe As Double) As String
        Dim strCriterio As String = ""

        strCriterio = "`id_equipe` = " & pId_Equipe

        Return strCriterio
    End Function

    ''' <summary>
    ''' Formats a movement type by id. "S" returns the sigla, "D" returns the description, and any
    ''' other code, including the default "SD", returns "sigla - descrição". Two separate lookups
    ''' are made, one per column.
    ''' </summary>
    Public Function Get_Descricao_Tipo_Km_Movimento(ByVal pId_Tipo_Km_Movimento As Double, Optional ByVal pTipo As String = "SD") As String
        Dim strResultado As String = ""
        Dim strSigla As String = ""
        Dim strDescricao As String = ""

        strSigla = CStr(GetValorCampoTabela("sigla", BD_Falcon & "." & istrTabela_Tipo_Km_Movimento, "`id` = " & pId_Tipo_Km_Movimento, "", True))
        strDescricao = CStr(GetValorCampoTabela("descricao", BD_Falcon & "." & istrTabela_Tipo_Km_Movimento, "`id` = " & pId_Tipo_Km_Movimento, "", True))

        Select Case pTipo
            Case "S"
                strResultado = strSigla
            Case "D"
                strResultado = strDescricao
            Case Else
                strResultado = strSigla & " - " & strDescricao
        End Select

        Return strResultado
    End Function

    ''' <summary>
    ''' Returns the movement type of the vehicle's newest movement, counted only while the vehicle
    ''' has an active team link. It returns 1 when there is no such movement, when the stored type
    ''' is NULL, or when the query fails after showing its error.
    ''' </summary>
    Public Function Get_Ultimo_Id_Tipo_Km_Movimento(ByVal pId_Veiculo As Double) As Double
        Dim strSQL As String = ""
        Dim lngId_Tipo_Km_Movimento As Double = 1
        Dim adoRst As Recordset = New Recordset

        Try
            strSQL = "SELECT * FROM " & BD_Falcon & "." & istrTabela_Processo_Veiculo_Mov & " `pvm` "
            strSQL &= " WHERE `pvm`.`id_veiculo` = " & pId_Veiculo
            strSQL &= "  AND EXISTS (SELECT 1 FROM " & BD_Falcon & "." & istrTabela_Processo_Equipe_Vei & " `pev` WHERE `pev`.`id_veiculo` = `pvm`.`id_veiculo` AND `pev`.`situacao` = 1)"
            ' Sorted by descending id, so this picks the newest movement overall, whatever its
            ' operation.
            strSQL &= " ORDER BY `pvm`.`id` DESC LIMIT 0, 1"

            With adoRst
                ' The record is read only when the query succeeds and the recordset is open.
                ' Otherwise the default of 1 set above is returned.
                If Query_Consult(strSQL, adoRst, True, True) Then
                    If .State = ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            lngId_Tipo_Km_Movimento = CDbl(IIf(IsDBNull(.Fields("id_tipo_km_movimento").Value), 1, .Fields("id_tipo_km_movimento").Value))
                        End If

                        .Close()
                    End If
                End If
            End With

            Return lngId_Tipo_Km_Movimento
        Catch ex As Exception
            With Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With

            Return lngId_Tipo_Km_Movimento
        Finally
            adoRst = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Keeps a single summary row per vehicle. A stored movement type of 0, which is also the
    ''' lookup default when no row exists, is treated as "no row" and triggers an INSERT. Any other
    ''' value triggers an UPDATE of that vehicle's row. The process id and current km are written
    ''' either way.
    ''' </summary>
    Public Sub Set_Processo_Veiculo_Grid(ByVal pId_Veiculo As Double, ByVal pId_Processo As Double, ByVal pId_Tipo_Km_Movimento As Double, ByVal pKm_Atual As Integer)
        Dim strQuery As String = ""
        Dim lngId_Tipo_Km_Movimento As Double = 0

        lngId_Tipo_Km_Movimento = CDbl(GetValorCampoTabela("`id_tipo_km_movimento`", BD_Falcon & "." & istrTabela_Processo_Veiculo_Grid, "`id_veiculo` = " & pId_Veiculo, 0, False))

        If lngId_Tipo_Km_Movimento = 0 Then
            strQuery = "INSERT INTO "
        Else
            strQuery = "UPDATE "
        End If

        strQuery &= BD_Falcon & "." & istrTabela_Processo_Veiculo_Grid & " SET "
        strQuery &= " `id_processo` = " & pId_Processo
        strQuery &= ", `km_atual` = " & pKm_Atual

        ' A newly inserted row always starts with type 1, whatever type was passed in. Only the
        ' UPDATE path writes pId_Tipo_Km_Movimento.
        If lngId_Tipo_Km_Movimento = 0 Then
            strQuery &= ", `id_veiculo` = " & pId_Veiculo
            strQuery &= ", `id_tipo_km_movimento` = 1"
        Else
            strQuery &= ", `id_tipo_km_movimento` = " & pId_Tipo_Km_Movimento
            ' The WHERE clause is added only for UPDATE, since the INSERT ... SET form sets
            ' `id_veiculo` as a column instead.
            strQuery &= " WHERE `id_veiculo` = " & pId_Veiculo
        End If

        Adodb_Connection.Execute(strQuery)
    End Sub

    ''' <summary>
    ''' Reads one field of the vehicle's summary row. "TKM" gives the movement type, "KM" the
    ''' current km and "PR" the process id. An unknown code, or a vehicle with no summary row, gives
    ''' 0.
    ''' </summary>
    Public Function Get_Processo_Veiculo_Grid(ByVal pId_Veiculo As Double, ByVal pTipo As String) As Double
        Select Case pTipo
            Case "TKM"
                Return CDbl(GetValorCampoTabela("`id_tipo_km_movimento`", BD_Falcon & "." & istrTabela_Processo_Veiculo_Grid, "`id_veiculo` = " & pId_Veiculo, 0, False))
            Case "KM"
                Return CDbl(GetValorCampoTabela("`km_atual`", BD_Falcon & "." & istrTabela_Processo_Veiculo_Grid, "`id_veiculo` = " & pId_Veiculo, 0, False))
            Case "PR"
                Return CDbl(GetValorCampoTabela("`id_processo`", BD_Falcon & "." & istrTabela_Processo_Veiculo_Grid, "`id_veiculo` = " & pId_Veiculo, 0, False))
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Maps the movement type last stored in the summary row to the next one expected in the
    ''' sequence 1 to 4. For example, a vehicle whose last movement was type 2 returns 3, and a
    ''' vehicle with no summary row returns 1.
    ''' </summary>
    Public Function Get_Regra_Processo_Veiculo_Grid(ByVal pId_Veiculo As Double) As Double
        Dim lngId_Tipo_Km_Movimento_Grid As Double = 0

        lngId_Tipo_Km_Movimento_Grid = Get_Processo_Veiculo_Grid(pId_Veiculo, "TKM")

        If lngId_Tipo_Km_Movimento_Grid = 0 Then
            'zero inicio
            Return 1
        ElseIf lngId_Tipo_Km_Movimento_Grid = 1 Then
            'zero finalizado
            Return 2
        ElseIf lngId_Tipo_Km_Movimento_Grid = 2 Then
            'kilometragem inicial
            Return 3
        ElseIf lngId_Tipo_Km_Movimento_Grid = 3 Then
            'kilometragem final
            Return 4
        Else
            ' Any stored type outside 0 to 3, including 4 after the final reading, gives -1, so
            ' callers can tell there is no next step in the sequence.
            Return -1
        End If
    End Function

    Public Sub Load_Historico_Processo_Veiculo_Mov(ByRef pDataGridView As DataGridView, ByVal pCriterio As String)
        ' The source table name comes from the grid control's Name, so renaming the control
        ' changes which table is read. pCriterio is passed through as the row filter.
        Call Carrega_DataGrid_Fill(pDataGridView, BD_Falcon, BD_Falcon, Normalize_Table_Name(pDataGridView.Name.ToString), "", pCriterio)

        ' Column widths are fitted only to the cells on screen after loading, not to every row.
        pDataGridView.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
    End Sub

    ''' <summary>
    ''' Loads teams keyed by `id`, labelled by sigla, with sigla and description as the columns.
    ''' pCriterio defaults to no filter.
    ''' </summary>
    Public Sub Carrega_LisView_Equipe(ByRef pListView_Equipe As ListView, ByVal pTamanho As Integer, Optional ByVal pCriterio As String = "")
        Load_ListView_Simples(pListView_Equipe, BD_Falcon, pCriterio, "`id`", "`sigla`", "", False, New String() {"`sigla`", "`descricao`"}, New String() {"`sigla`", "`descricao`"}, False, pTamanho)
    End Sub

    ''' <summary>
    ''' The column set depends on the current View. LargeIcon shows short codes sorted by sigla at a
    ''' fixed size of 500, ignoring pTamanho. Details shows full names sorted by name, using
    ''' pTamanho. Any other View loads nothing, so set View before calling.
    ''' </summary>
    Public Sub Carrega_LisView_Equipe_Col(ByRef pListView_Equipe_Col As ListView, ByVal pTamanho As Integer, ByVal pCriterio As String)
        If pListView_Equipe_Col.View = View.LargeIcon Then
            Load_ListView_Simples(pListView_Equipe_Col, BD_Falcon, pCriterio, "`id_colaborador`", "`ds_colaborador`", "", True, New String() {"`sg_colaborador`", "`sg_setor`", "`sg_profissao`"}, New String() {"`sg_colaborador`"}, True, 500)
        ElseIf pListView_Equipe_Col.View = View.Details Then
            Load_ListView_Simples(pListView_Equipe_Col, BD_Falcon, pCriterio, "`id_colaborador`", "`ds_colaborador`", "", True, New String() {"`sg_colaborador`", "`ds_colaborador`", "`ds_setor`", "`ds_profissao`"}, New String() {"`ds_colaborador`"}, False, pTamanho)
        End If
    End Sub

    ''' <summary>
    ''' Same View-dependent loading as the team-member list, but keyed by the collaborator's own
    ''' `id` and sorted by `descricao` in both views.
    ''' </summary>
    Public Sub Carrega_ListView_Colaborador(ByRef pListView_Colaborador As ListView, ByVal pTamanho As Integer, ByVal pCriterio As String)
        If pListView_Colaborador.View = View.LargeIcon Then
            Load_ListView_Simples(pListView_Colaborador, BD_Falcon, pCriterio, "`id`", "`descricao`", "", True, New String() {"`sigla`", "`sg_setor`", "`sg_profissao`"}, New String() {"`descricao`"}, True, 500)
        ElseIf pListView_Colaborador.View = View.Details Then
            Load_ListView_Simples(pListView_Colaborador, BD_Falcon, pCriterio, "`id`", "`descricao`", "", True, New String() {"`sigla`", "`descricao`", "`ds_setor`", "ds_profissao"}, New String() {"`descricao`"}, False, pTamanho)
        End If
    End Sub

    ''' <summary>
    ''' Turns the checked sector items, or the selected ones when none are checked, into "`id_setor`
    ''' IN(...)". It returns an empty string when no item has a positive numeric Name, so callers
    ''' must handle an empty filter.
    ''' </summary>
    Public Function Get_Criterio_ListView_Setor_Colaborador(ByRef pListView_Setor As ListView) As String
        Dim lngId_Setor As Double = 0
        Dim strId_Setor As String = ""

        With pListView_Setor
            If .CheckedItems.Count > 0 Then
                For X As Integer = 0 To .CheckedItems.Count - 1
                    lngId_Setor = Convert.ToDouble(IIf(IsNumeric(.CheckedItems(X).Name.ToString), .CheckedItems(X).Name.ToString, 0))

                    If lngId_Setor > 0 Then
                        strId_Setor &= IIf(strId_Setor.Trim <> "", ",", "") & lngId_Setor
                    End If
                Next
            ElseIf .SelectedItems.Count > 0 Then
                For X As Integer = 0 To .SelectedItems.Count - 1
                    lngId_Setor = Convert.ToDouble(IIf(IsNumeric(.SelectedItems(X).Name.ToString), .SelectedItems(X).Name.ToString, 0))

                    If lngId_Setor > 0 Then
                        strId_Setor &= IIf(strId_Setor.Trim <> "", ",", "") & lngId_Setor
                    End If
                Next
            End If

            If strId_Setor.Trim <> "" Then strId_Setor = IIf(strId_Setor.Trim <> "", "`id_setor` IN(" & strId_Setor & ")", "")
        End With

        Return strId_Setor

    End Function

    Public Sub Carrega_ListView_Setores(ByRef pListView As ListView)
        ' No key column or criterion is passed. Items are sorted by `descricao` at size 500.
        Load_ListView_Simples(pListView, BD_Falcon, "", "", "descricao", "equipe", False, Nothing, New String() {"descricao"}, False, 500)
    End Sub

    ''' <summary>
    ''' Returns a three-line label: the collaborator's sigla, sector sigla and profession sigla,
    ''' separated by line breaks. A missing id gives just the two line breaks. Any exception gives
    ''' an empty string.
    ''' </summary>
    Public Function Get_Descricao_Colaborador_Especial(ByVal pId_Colaborador As Double) As String
        Dim strRetorno As String = ""
        Dim strSigla As String = ""
        Dim strSg_Setor As String = ""
        Dim strSg_Profissao As String = ""
        Dim strCriterio As String = ""
        Dim adoRst As Recordset = New Recordset

        Try

            strCriterio = "SELECT * FROM " & BD_Falcon & "." & istrTabela_Colaborador & " WHERE `id` = " & pId_Colaborador

            If Query_Consult(strCriterio, adoRst, True, True) Then
                With adoRst
                    If .State = ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            ' NULL columns become empty strings, so a line is blank rather than
                            ' failing the whole label.
                            strSigla = IIf(IsDBNull(.Fields("sigla").Value), "", .Fields("sigla").Value)

                            strSg_Setor = IIf(IsDBNull(.Fields("sg_setor").Value), "", .Fields("sg_setor").Value)
                            strSg_Profissao = IIf(IsDBNull(.Fields("sg_profissao").Value), "", .Fields("sg_profissao").Value)
                        End If

                        .Close()
                    End If
                End With
            End If

            strRetorno = strSigla & vbNewLine & strSg_Setor & vbNewLine & strSg_Profissao

        Catch ex As Exception
            strRetorno = ""
        Finally
            adoRst = Nothing
        End Try

        Return strRetorno
    End Function

    ''' <summary>
    ''' The parameter is untyped, so the &gt; 0 test relies on late-bound comparison. The result
    ''' starts with "AND " so it can be appended directly to an existing criterion. A value of 0 or
    ''' less adds nothing.
    ''' </summary>
    Public Function Get_Criterio_Tipo_Modelo_Veiculo_Tipo_Marca_Veiculo(ByVal pId_Tipo_Marca_Veiculo) As String
        Dim strCriterio As String = ""

        strCriterio = IIf(pId_Tipo_Marca_Veiculo > 0, "AND `id_tipo_marca_veiculo` = " & pId_Tipo_Marca_Veiculo, "")

        Return strCriterio
    End Function

    Public Function Get_Criterio_Veiculo_Patrimonio() As String
        Dim strCriterio As String = ""

        ' Combines a fixed-value test on one column with a second predicate, both taken from
        ' module-level strings.
        strCriterio = istrTabela_Patrimonio_Campo_TUC_BD_Imob & " = 615 AND " & istrTabela_Patrimonio_Criterio_Bem_Ativo_BD_Imob

        Return strCriterio
    End Function

    Public Sub Carrega_Imagem_Colaborador(ByRef pImageList As ImageList)
        Call Load_ImagemList(pImageList, "igl_Colaborador", "imagem_colaborador", "", "")
    End Sub

    ''' <summary>
    ''' Both lists are filled from the same source with different image columns, so the front and
    ''' back images of a vehicle share the same key.
    ''' </summary>
    Public Sub Carrega_Imagem_Veiculos_Frente_Tras(ByRef pImageList_Front As ImageList, ByRef pImageList_Back As ImageList)
        Call Load_ImagemList(pImageList_Front, "igl_vw_veiculo_operacao", "imagem_frente", "", "")
        Call Load_ImagemList(pImageList_Back, "igl_vw_veiculo_operacao", "imagem_tras", "", "")
    End Sub

#End Region

End Module
