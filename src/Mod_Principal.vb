' Shared helpers for the program's Windows Forms screens, all working against a MySQL database
' through ADODB. Most helpers build an SQL string, run it with Clas_MySQL.Query_Consult into a
' Recordset, read fields with DBNull replaced by an empty string or 0, and close the Recordset.
' Load_ComboBoxFilter fills a ComboBox with Clas_ComboBox_Filter items from the search_setting
' table, and the GetKey, GetColumnName, GetColumnFriend and GetSelectedIndex functions read those
' items back. Load_Dinamic_Dice and Load_Info_Veiculo pair controls with table columns by passing
' control names through Mod_Head.Normalize_Column_Name, so a control's name must normalize to an
' existing column. De_Para_Sub_Tabelas copies one row's values into the tables that reference it,
' through the shared Clas_MySQL.Adodb_Connection.
Imports Falcon_Sup
Imports ADODB

Public Module Mod_Principal

#Region "Sub_Rotinas"

    ''' <summary>
    ''' Power curve rounded to two decimals. For kWh = 1000, 1000 ^ 0.7428 is about 169.20, times
    ''' 0.0606 is about 10.25.
    ''' </summary>
    Function Calculate_kWh_To_kVA(ByVal kWh As Double) As Double

        Return Math.Round((kWh ^ 0.7428) * 0.0606, 2)

    End Function

    ''' <summary>
    ''' Reads the row pId from pReferenced_Table_Schema.pTable_Name. It then finds every foreign key
    ''' in pTable_Schema that points at that table and writes the row's sigla, descricao, instalacao
    ''' and valor into the referencing tables' copy columns sg_&lt;table&gt;, ds_&lt;table&gt;,
    ''' in_&lt;table&gt; and vl_&lt;table&gt;, on the rows whose key column equals pId.
    ''' </summary>
    Sub De_Para_Sub_Tabelas(ByVal pTable_Schema As String, ByVal pReferenced_Table_Schema As String, ByVal pTable_Name As String, ByVal pId As Double)

        Dim Table_Schema As String = ""
        Dim Table_Name As String = ""
        Dim Column_Name As String = ""

        Dim Valid_Sigla As Boolean = False
        Dim Valid_Descricao As Boolean = False
        Dim Valid_Instalacao As Boolean = False
        Dim Valid_Valor As Boolean = False

        Dim Best_Sigla As String = ""
        Dim Best_Descricao As String = ""
        Dim Best_Instalacao As String = ""
        Dim Best_Valor As Double = 0

        Dim strConsulta As String = ""

        Dim strCampos As String = ""

        Dim rst As New ADODB.Recordset

        Try

            ' Checks each source column before reading it, so a table without one of these columns
            ' gives that value as empty or 0 instead of a missing-field error.
            Valid_Sigla = Mod_Hand.Valid_Exist_Column_Name(pReferenced_Table_Schema, pTable_Name, "sigla")
            Valid_Descricao = Mod_Hand.Valid_Exist_Column_Name(pReferenced_Table_Schema, pTable_Name, "descricao")
            Valid_Instalacao = Mod_Hand.Valid_Exist_Column_Name(pReferenced_Table_Schema, pTable_Name, "instalacao")
            Valid_Valor = Mod_Hand.Valid_Exist_Column_Name(pReferenced_Table_Schema, pTable_Name, "valor")

            strConsulta = "SELECT * FROM " & pReferenced_Table_Schema & "." & pTable_Name & " WHERE `id` = " & CStr(pId)

            ' If no row matches pId, the Best_ values keep their defaults, so later updates write
            ' only vl_<table> (as 0).
            If Clas_MySQL.Query_Consult(strConsulta, rst) Then
                With rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            If Valid_Sigla Then
                                Best_Sigla = IIf(IsDBNull(rst.Fields("sigla").Value), "", rst.Fields("sigla").Value)
                            Else
                                Best_Sigla = ""
                            End If
                            If Valid_Descricao Then
                                Best_Descricao = IIf(IsDBNull(rst.Fields("descricao").Value), "", rst.Fields("descricao").Value)
                            Else
                                Best_Descricao = ""
                            End If
                            If Valid_Instalacao Then
                                Best_Instalacao = IIf(IsDBNull(rst.Fields("instalacao").Value), "", rst.Fields("instalacao").Value)
                            Else
                                Best_Instalacao = ""
                            End If
                            If Valid_Valor Then
                                Best_Valor = IIf(IsDBNull(rst.Fields("valor").Value), 0, rst.Fields("valor").Value)
                            Else
                                Best_Valor = 0
                            End If
                        End If
                        ' The same Recordset is reused by the second query below, so it has to be
                        ' closed here first.
                        .Close()
                    End If
                End With
            End If

            ' Backticks are stripped because information_schema stores bare names. For example, a
            ' pTable_Name of `cidade` is compared as cidade.
            strConsulta = "SELECT * FROM " & Clas_MySQL.MySql_Information_Schema & ".KEY_COLUMN_USAGE " & _
                          " WHERE TABLE_SCHEMA = '" & pTable_Schema.Replace("`", "") & "'  " & _
                          " AND REFERENCED_TABLE_SCHEMA = '" & pReferenced_Table_Schema.Replace("`", "") & "'  " & _
                          " AND REFERENCED_TABLE_NAME = '" & pTable_Name.Replace("`", "") & "'"

            If Clas_MySQL.Query_Consult(strConsulta, rst) Then
                With rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            Do While Not rst.EOF

                                Table_Schema = IIf(IsDBNull(rst.Fields("TABLE_SCHEMA").Value), "", rst.Fields("TABLE_SCHEMA").Value)
                                Table_Name = IIf(IsDBNull(rst.Fields("TABLE_NAME").Value), "", rst.Fields("TABLE_NAME").Value)
                                Column_Name = IIf(IsDBNull(rst.Fields("COLUMN_NAME").Value), "", rst.Fields("COLUMN_NAME").Value)

                                ' The copy columns are looked up in each referencing table, named
                                ' with a prefix plus the bare referenced table name, for example
                                ' sg_cidade.
                                Valid_Sigla = Mod_Hand.Valid_Exist_Column_Name(Table_Schema, Table_Name, "sg_" & pTable_Name.Replace("`", ""))
                                Valid_Descricao = Mod_Hand.Valid_Exist_Column_Name(Table_Schema, Table_Name, "ds_" & pTable_Name.Replace("`", ""))
                                Valid_Instalacao = Mod_Hand.Valid_Exist_Column_Name(Table_Schema, Table_Name, "in_" & pTable_Name.Replace("`", ""))
                                Valid_Valor = Mod_Hand.Valid_Exist_Column_Name(Table_Schema, Table_Name, "vl_" & pTable_Name.Replace("`", ""))

                                ' Rows with no table or column name are skipped, since no UPDATE
                                ' target or WHERE column could be built.
                                If Table_Name.Trim <> "" And Column_Name.Trim <> "" Then

                                    strConsulta = "UPDATE " & IIf(Table_Schema.Trim <> "", Table_Schema & ".", "") & Table_Name & " SET "
                                    strCampos = ""

                                    ' Text copies are written only when the source value is
                                    ' non-blank, so a blank sigla never overwrites an existing
                                    ' copy.
                                    If Valid_Sigla And Best_Sigla.Trim <> "" Then

                                        strCampos = IIf(strCampos.Trim <> "", ",", "") & "`sg_" & pTable_Name.Replace("`", "") & "` = '" & Clas_Main.Set_String_MySql(Best_Sigla, False) & "'"

                                    End If

                                    If Valid_Descricao And Best_Descricao.Trim <> "" Then

                                        strCampos = strCampos & IIf(strCampos.Trim <> "", ",", "") & "`ds_" & pTable_Name.Replace("`", "") & "` = '" & Clas_Main.Set_String_MySql(Best_Descricao, False) & "'"

                                    End If

                                    If Valid_Instalacao And Best_Instalacao.Trim <> "" Then

                                        strCampos = strCampos & IIf(strCampos.Trim <> "", ",", "") & "`in_" & pTable_Name.Replace("`", "") & "` = '" & Clas_Main.Set_String_MySql(Best_Instalacao, False) & "'"

                                    End If

                                    ' Unlike the text columns, the value column is always written
                                    ' when it exists, including 0 for a NULL or missing source
                                    ' value.
                                    If Valid_Valor Then

                                        strCampos = strCampos & IIf(strCampos.Trim <> "", ",", "") & "`vl_" & pTable_Name.Replace("`", "") & "` = " & Clas_Main.Set_Double_MySql(Best_Valor) & ""

                                    End If

                                    ' For example, this builds UPDATE schema.tabela SET
                                    ' `sg_cidade` = 'X',`vl_cidade` = 0 WHERE `id_cidade` = 7.
                                    strConsulta = strConsulta & strCampos & " WHERE `" & Column_Name.Replace("`", "") & "` = " & CStr(pId)

                                    ' When no copy column exists in the referencing table,
                                    ' strCampos stays empty and no UPDATE is executed.
                                    If strCampos.Trim <> "" Then Clas_MySQL.Adodb_Connection.Execute(strConsulta)

                                End If

                                rst.MoveNext()

                            Loop
                        End If
                        .Close()
                    End If
                End With
            End If

        Catch ex As Exception
            ' Prefers the last ADO error on the shared connection, because it carries the MySQL
            ' message; otherwise shows the .NET exception text.
            With Clas_MySQL.Adodb_Connection.Errors
                If .Count > 0 Then
                    MessageBox.Show("Erro: " & .Item(.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        End Try

    End Sub

    ''' <summary>
    ''' Lowercases first, so the prefix is removed whatever its case. For example,
    ''' TS_Barra_Inferior_TSDDB_Projeto_Obra becomes obra.
    ''' </summary>
    Function Normaliza_Table_Name_Operacao(ByVal pTabela As String) As String

        Return pTabela.ToLower.Replace("ts_barra_inferior_tsddb_projeto_", "")

    End Function

#End Region

#Region "Funções"

    Function GetKey_ComboBoxFilter(ByRef ObjComboBox As Windows.Forms.ComboBox)

        Return Convert.ToInt32(CType(ObjComboBox.SelectedItem, Clas_ComboBox_Filter).Key.ToString)

    End Function

    Function GetColumnName_ComboBoxFilter(ByRef ObjComboBox As Windows.Forms.ComboBox)

        Return CType(ObjComboBox.SelectedItem, Clas_ComboBox_Filter).Column_Name

    End Function

    Function GetColumnFriend_ComboBoxFilter(ByRef ObjComboBox As Windows.Forms.ComboBox)

        Return CType(ObjComboBox.SelectedItem, Clas_ComboBox_Filter).Column_Friend

    End Function

    ''' <summary>
    ''' Returns the index of the first item whose Key equals alngCodigo, or 0 when none matches.
    ''' </summary>
    Function GetSelectedIndex_ComboBoxFilter(ByRef ObjComboBox As Windows.Forms.ComboBox, ByVal alngCodigo As Long) As Long

        Dim intItens As Integer

        GetSelectedIndex_ComboBoxFilter = 0

        For intItens = 0 To ObjComboBox.Items.Count - 1
            If CType(ObjComboBox.Items.Item(intItens), Clas_ComboBox_Filter).Key = alngCodigo Then
                GetSelectedIndex_ComboBoxFilter = intItens
                ' Pushing the counter to Count makes Next step past the last index, which ends the
                ' loop at the first match.
                intItens = ObjComboBox.Items.Count
            End If
        Next intItens

    End Function

    ''' <summary>
    ''' The schema filter is either the full pData_Base_Table or, when pPrefix is set, only the text
    ''' before its first underscore; for example, abc_def gives abc. The table filter comes from the
    ''' ComboBox's own name.
    ''' </summary>
    Sub Load_ComboBoxFilter(ByRef pComboBox As Windows.Forms.ComboBox, ByVal pData_Base_Search_Setting As String, ByVal pData_Base_Table As String, ByVal pPrefix As Boolean)

        Dim strTable As String = ""
        Dim strConsulta As String = ""

        Dim rst As New ADODB.Recordset

        If pPrefix Then
            strTable = Left(pData_Base_Table, InStr(pData_Base_Table, "_") - 1)
        Else
            strTable = pData_Base_Table
        End If

        pComboBox.Items.Clear()

        strConsulta = strConsulta & "SELECT `order`, `column_name`, `column_friend` "
        strConsulta = strConsulta & "  FROM " & pData_Base_Search_Setting & ".`search_setting` "
        strConsulta = strConsulta & " WHERE `schema_name` = '" & strTable & "' "
        strConsulta = strConsulta & "   AND `table_name` = '" & Mod_Head.Normalize_Table_Name(pComboBox.Name.ToString) & "' "
        strConsulta = strConsulta & "   AND `filter` = 1 ORDER BY `order` ASC"

        If Clas_MySQL.Query_Consult(strConsulta, rst) Then
            With rst
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    If .RecordCount > 0 Then
                        pComboBox.Items.Add(New Clas_ComboBox_Filter(0, "Todos campos", "Todos os campos"))
                        Do While Not rst.EOF
                            pComboBox.Items.Add(New Clas_ComboBox_Filter(CLng(IIf(IsDBNull(rst.Fields("order").Value), 0, rst.Fields("order").Value)), IIf(IsDBNull(rst.Fields("column_name").Value), "", rst.Fields("column_name").Value).ToString, IIf(IsDBNull(rst.Fields("column_friend").Value), "", rst.Fields("column_friend").Value).ToString))
                            rst.MoveNext()
                        Loop
                        pComboBox.SelectedIndex = 0
                    End If
                    .Close()
                End If
            End With
        End If

        rst = Nothing

    End Sub

    ''' <summary>
    ''' Sets which toolbar buttons and the Id box are enabled after a register-screen action named
    ''' by pstr_Regra. The Novo button's own text ("&amp;Novo" or "&amp;Cancelar") holds the toggle
    ''' state between calls.
    ''' </summary>
    Sub Regras_Botoes_Cadastro_Padrao(ByRef pfrm_Owner As Windows.Forms.Form, _
                                  ByVal pstr_Regra As String, _
                                  ByRef ptsb_Novo As Windows.Forms.ToolStripButton, _
                                  ByRef ptsb_Salvar As Windows.Forms.ToolStripButton, _
                                  ByRef ptsb_Excluir As Windows.Forms.ToolStripButton, _
                                  ByRef ptsb_Pesquisar As Windows.Forms.ToolStripButton, _
                                  ByRef ptsb_Fechar As Windows.Forms.ToolStripButton, _
                                  ByRef ptxt_Id As Windows.Forms.TextBox, _
                                  Optional ByRef pchk_Ativo As Windows.Forms.CheckBox = Nothing)

        'Salvar 
        'Novo
        'Excluir
        'Pesquisar
        'Fechar

        Dim blnNovo As Boolean = True
        Dim blnSalvar As Boolean = True
        Dim blnExcluir As Boolean = True
        Dim blnPesquisar As Boolean = True
        Dim blnFechar As Boolean = True

        Dim blnTXTCodigo As Boolean = True

        Select Case pstr_Regra
            Case Is = "Novo"
                Mod_Head.Form_Clear(pfrm_Owner)
                If Not pchk_Ativo Is Nothing Then
                    pchk_Ativo.Checked = True
                End If
                ptxt_Id.Text = CStr(0)
                ' The "Novo" action toggles. If the text was "&Novo", Salvar turns on, Pesquisar,
                ' Fechar and the Id box turn off, and the button becomes "&Cancelar". If the text
                ' was "&Cancelar", the reverse happens and it returns to "&Novo".
                blnSalvar = ptsb_Novo.Text = "&Novo"
                blnExcluir = False
                blnPesquisar = ptsb_Novo.Text = "&Cancelar"
                blnFechar = ptsb_Novo.Text = "&Cancelar"
                blnTXTCodigo = ptsb_Novo.Text = "&Cancelar"
                ptsb_Novo.Image = IIf(ptsb_Novo.Text = "&Novo", My.Resources.Resources.remove, My.Resources.Resources.add)
                ptsb_Novo.Text = IIf(ptsb_Novo.Text = "&Novo", "&Cancelar", "&Novo")
            Case Is = "Excluir"
                Mod_Head.Form_Clear(pfrm_Owner)
                If Not pchk_Ativo Is Nothing Then
                    pchk_Ativo.Checked = True
                End If
                ptxt_Id.Text = CStr(0)
                blnSalvar = False
                blnExcluir = False
            Case Is = "Salvar"
                ptsb_Novo.Image = My.Resources.Resources.add
                ptsb_Novo.Text = "&Novo"
            Case Is = "Pesquisar"
                ' Salvar and Excluir are enabled only for a numeric Id above 0. For example, "12"
                ' enables them, while "0" or "abc" (read as 0) disables them.
                blnSalvar = IIf(IsNumeric(ptxt_Id.Text), ptxt_Id.Text, 0) > 0
                blnExcluir = IIf(IsNumeric(ptxt_Id.Text), ptxt_Id.Text, 0) > 0
        End Select

        ' The Id box is enabled only when blnTXTCodigo holds and it has text. After Novo or
        ' Excluir it holds "0", so only blnTXTCodigo decides.
        ptxt_Id.Enabled = IIf(blnTXTCodigo, ptxt_Id.Text.Length > 0, blnTXTCodigo)

        ' Novo is never disabled by any rule here.
        ptsb_Novo.Enabled = blnNovo
        ptsb_Salvar.Enabled = blnSalvar
        ptsb_Excluir.Enabled = blnExcluir
        ptsb_Pesquisar.Enabled = blnPesquisar
        ptsb_Fechar.Enabled = blnFechar

    End Sub

    ''' <summary>
    ''' Callers always receive an empty string.
    ''' </summary>
    Function Get_Sub_Tabelas_Desconsiderar(ByVal pTable_Name As String) As String

        'Após um teste verificamos que a refenciação direta tem melhor adequação.

        Get_Sub_Tabelas_Desconsiderar = ""

    End Function

    ''' <summary>
    ''' Sums the numeric values of entries in a text made of ";"-terminated items of the form
    ''' name?value or name?value$rest, counting only items whose name starts with astrBusca. Each
    ''' item, the last included, must end with ";".
    ''' </summary>
    Function Fat_BuscaValorItem(ByVal astrTexto As String, _
                                ByVal astrBusca As String) As Double

        Dim lngPosBase As Integer
        Dim lngPosInicial As Integer
        Dim lngPosFinal As Integer
        Dim lngPosInterrogacao As Integer
        Dim lngPosCifrao As Integer
        Dim strOriginal As String
        Dim strNomeCampo As String

        Dim dblValor As Double

        Fat_BuscaValorItem = 0
        dblValor = 0
        lngPosBase = 1

        'Encontra a posição do caracter posteriormente procurado 
        lngPosInicial = InStr(lngPosBase, astrTexto, astrBusca)

        ' Scanning starts at the first occurrence of astrBusca, so items before it are never read.
        If lngPosInicial > 0 Then

            Do While lngPosInicial <= Len(astrTexto)

                'Procura o separador 
                lngPosFinal = InStr(lngPosInicial, astrTexto, ";")
                'Obtém o conteúdo  
                'e corta pelos lados 
                strOriginal = Trim(Mid(astrTexto, lngPosInicial, lngPosFinal - lngPosInicial))

                lngPosInterrogacao = InStr(1, strOriginal, "?")
                lngPosCifrao = InStr(1, strOriginal, "$")

                ' Each item needs a "?"; the name is everything before it.
                strNomeCampo = Left(strOriginal, lngPosInterrogacao - 1)

                If Left(strNomeCampo, Len(astrBusca)) = astrBusca Then
                    If lngPosCifrao > 0 Then
                        ' The value is the text between "?" and "$" (or the item's end). Its "."
                        ' is turned into ",", so the implicit conversion reads it as a decimal
                        ' under a culture that uses a comma separator.
                        dblValor = Replace(Mid(strOriginal, lngPosInterrogacao + 1, lngPosCifrao - 1 - lngPosInterrogacao), ".", ",")
                    Else
                        dblValor = Replace(Mid(strOriginal, lngPosInterrogacao + 1, Len(strOriginal) - lngPosInterrogacao), ".", ",")
                    End If
                End If

                ' A search term of 11 or more characters adds nothing, so the function then
                ' returns 0. For example, with "ab?1.5$x;ab?2;" and "ab", the items give 1.5 and
                ' 2, returning 3.5.
                If Len(astrBusca) < 11 Then
                    If Left(strNomeCampo, Len(astrBusca)) = astrBusca Then
                        Fat_BuscaValorItem = Fat_BuscaValorItem + dblValor
                    End If
                End If

                lngPosInicial = lngPosFinal + 1

            Loop

        End If

    End Function

    ''' <summary>
    ''' First looks for the point paired with pId in the relation table. Only if none is found and
    ''' both coordinates are positive does it fall back to the point whose r_nox and r_noy match
    ''' exactly. It returns 0 when neither lookup finds a point or any error occurs.
    ''' </summary>
    Function Get_Ponto_Notavel(ByVal pId As Double, Optional ByVal pNoX As Double = 0, Optional ByVal pNoY As Double = 0) As Double

        Dim dblId As Double = 0

        Try

            dblId = CType(Clas_Main.GetValorCampoTabela("`id_ponto_notavel_2`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Ponto_Notavel_Rel, "`id_ponto_notavel_1` = " & CStr(pId), 0, True), Double)

            If dblId = 0 And pNoX > 0 And pNoY > 0 Then
                dblId = CType(Clas_Main.GetValorCampoTabela("`id`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Ponto_Notavel, "`r_nox` = " & Clas_Main.Set_Double_MySql(pNoX) & " AND `r_noy` = " & Clas_Main.Set_Double_MySql(pNoY), 0, True), Double)
            End If

            Return dblId

        Catch ex As Exception

            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the point's id_tipo_ponto_notavel equals 15. A missing row, a NULL
    ''' type or any error gives False.
    ''' </summary>
    Function Get_Tipo_Ponto_Notavel_Virtual(ByVal pId As Double) As Boolean

        Dim blnReturn As Boolean = False

        Dim dblId As Double = 0

        Dim strConsulta As String = ""

        Dim rst As New ADODB.Recordset

        Try

            strConsulta = "SELECT * FROM " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Ponto_Notavel & " WHERE `id` = " & CStr(pId)

            If Clas_MySQL.Query_Consult(strConsulta, rst) Then
                With rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            dblId = CType(IIf(IsDBNull(rst.Fields("id_tipo_ponto_notavel").Value), 0, rst.Fields("id_tipo_ponto_notavel").Value), Double)
                        End If
                        .Close()
                    End If
                End With
            End If

            If dblId = 15 Then
                blnReturn = True
            Else
                blnReturn = False
            End If

            Return blnReturn

        Catch ex As Exception

            Return False

        Finally

            rst = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Loads one vehicle row and pushes its values into the given PictureBoxes and Labels, choosing
    ''' each control's content by its normalized name. Controls whose names match no case are left
    ''' unchanged, and nothing changes if the vehicle is not found.
    ''' </summary>
    Sub Load_Info_Veiculo(ByVal pId_Veiculo As Double, _
                          ByRef pPictureBox() As Windows.Forms.PictureBox, _
                          ByRef pLabel() As Windows.Forms.Label)

        Dim dblId_Tipo_Marca_Veiculo As Double = 0
        Dim strSg_Marca_Veiculo As String = ""

        Dim dblId_Tipo_Modelo_Veiculo As Double = 0
        Dim strSg_Tipo_Modelo_Veiculo As String = ""
        Dim strDs_Tipo_Modelo_Veiculo As String = ""

        Dim strSg_Proprietario As String = ""
        Dim strDs_Tipo_Uso_Veiculo As String = ""

        Dim strVersao As String = ""
        Dim strIndicativo As String = ""
        Dim strPlaca As String = ""
        Dim intKm_Atual As Integer = 0

        Dim blnMunck As Boolean = False

        Dim strCampo As String = ""
        Dim strCampo_Label As String = ""

        Dim rst As New ADODB.Recordset

        Dim strConsulta As String = ""

        strConsulta = ""
        strConsulta = strConsulta & "SELECT * FROM " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Veiculo & " WHERE `id` = " & CStr(pId_Veiculo)
        If Clas_MySQL.Query_Consult(strConsulta, rst) Then
            With rst
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    If .RecordCount > 0 Then

                        dblId_Tipo_Marca_Veiculo = CType(IIf(IsDBNull(rst.Fields("id_tipo_marca_veiculo").Value), 0, rst.Fields("id_tipo_marca_veiculo").Value), Double)
                        strSg_Marca_Veiculo = CType(IIf(IsDBNull(rst.Fields("sg_tipo_marca_veiculo").Value), "", rst.Fields("sg_tipo_marca_veiculo").Value), String)

                        dblId_Tipo_Modelo_Veiculo = CType(IIf(IsDBNull(rst.Fields("id_tipo_modelo_veiculo").Value), 0, rst.Fields("id_tipo_modelo_veiculo").Value), Double)
                        strSg_Tipo_Modelo_Veiculo = CType(IIf(IsDBNull(rst.Fields("sg_tipo_modelo_veiculo").Value), "", rst.Fields("sg_tipo_modelo_veiculo").Value), String)
                        strDs_Tipo_Modelo_Veiculo = CType(IIf(IsDBNull(rst.Fields("ds_tipo_modelo_veiculo").Value), "", rst.Fields("ds_tipo_modelo_veiculo").Value), String)

                        strSg_Proprietario = CType(IIf(IsDBNull(rst.Fields("sg_veiculo_proprietario").Value), "", rst.Fields("sg_veiculo_proprietario").Value), String)
                        strDs_Tipo_Uso_Veiculo = CType(IIf(IsDBNull(rst.Fields("ds_tipo_uso_veiculo").Value), "", rst.Fields("ds_tipo_uso_veiculo").Value), String)

                        strVersao = CType(IIf(IsDBNull(rst.Fields("versao").Value), "", rst.Fields("versao").Value), String)
                        strIndicativo = CType(IIf(IsDBNull(rst.Fields("indicativo").Value), "", rst.Fields("indicativo").Value), String)
                        strPlaca = CType(IIf(IsDBNull(rst.Fields("placa").Value), "", rst.Fields("placa").Value), String)
                        ' A NULL km_atual becomes the string "0", which CType turns into 0.
                        intKm_Atual = CType(IIf(IsDBNull(rst.Fields("km_atual").Value), "0", rst.Fields("km_atual").Value), Integer)

                        ' The inner IIf maps NULL to 0, so a NULL munck reads as False and any
                        ' non-zero value as True.
                        blnMunck = CType(IIf(IIf(IsDBNull(rst.Fields("munck").Value), 0, rst.Fields("munck").Value) = 0, False, True), Boolean)

                        For Each PictureBox_Loop As Windows.Forms.PictureBox In pPictureBox

                            strCampo = Mod_Head.Normalize_Column_Name(PictureBox_Loop.Name.ToString)

                            Select Case strCampo

                                Case Is = "tipo_marca_veiculo"

                                    Mod_Hand.Get_PictureBox(dblId_Tipo_Marca_Veiculo, strCampo, PictureBox_Loop, "logo_marca", "", "")

                                Case Is = "tipo_modelo_veiculo"

                                    ' The model image lookup is narrowed to the vehicle's brand,
                                    ' as well as the model id.
                                    Mod_Hand.Get_PictureBox(dblId_Tipo_Modelo_Veiculo, strCampo, PictureBox_Loop, "imagem_lado", "`id_tipo_marca_veiculo` = " & CStr(dblId_Tipo_Marca_Veiculo), "")

                                Case Is = "placa"
                                    ' Plates shorter than seven characters leave the picture
                                    ' unchanged. The image depends on whether the last four
                                    ' characters are numeric: for example, ABC1234 gets
                                    ' Placa_Mod_1, while ABC1D23 (ending 1D23) gets Placa_Mod_2.
                                    If strPlaca.Length >= 7 Then
                                        If IsNumeric(CType(Right(strPlaca, 4), String)) = False Then
                                            PictureBox_Loop.Image = My.Resources.Placa_Mod_2_256x92
                                        Else
                                            PictureBox_Loop.Image = My.Resources.Placa_Mod_1_256x92
                                        End If
                                    End If

                            End Select

                        Next

                        For Each Label_Loop As Windows.Forms.Label In pLabel

                            strCampo_Label = Mod_Head.Normalize_Column_Name(Label_Loop.Name.ToString)

                            Select Case strCampo_Label

                                Case Is = "placa"

                                    If strPlaca.Length >= 7 Then
                                        ' Shows the first three and last four characters joined by
                                        ' a dash, for example ABC1234 as ABC-1234. Its background
                                        ' follows the same numeric test as the plate image.
                                        Label_Loop.Text = CType(Left(strPlaca, 3) & "-" & Right(strPlaca, 4), String)

                                        If IsNumeric(CType(Right(strPlaca, 4), String)) = False Then
                                            Label_Loop.BackColor = Color.White
                                        Else
                                            Label_Loop.BackColor = Color.Gainsboro
                                        End If
                                    End If

                                Case Is = "ds_tipo_modelo_veiculo"

                                    Label_Loop.Text = strDs_Tipo_Modelo_Veiculo

                                Case Is = "ds_tipo_uso_veiculo"

                                    Label_Loop.Text = strDs_Tipo_Uso_Veiculo

                                Case Is = "versao"

                                    Label_Loop.Text = strVersao

                                Case Is = "indicativo"

                                    Label_Loop.Text = strIndicativo

                                Case Is = "km_atual"

                                    ' Formats the mileage with thousands grouping in the current
                                    ' culture.
                                    Label_Loop.Text = Format(intKm_Atual, "#,0.")

                                Case Is = "munck"

                                    Label_Loop.Text = CType(IIf(blnMunck, "Com Munck", "Sem Munck"), String)

                            End Select

                        Next

                    End If
                    .Close()
                End If
            End With
        End If

        rst = Nothing

    End Sub

    ''' <summary>
    ''' Fills controls from a table named after sender's normalized name, with pCriterio appended
    ''' verbatim as the WHERE clause. Each control's normalized name must be a column of that table.
    ''' Each returned row overwrites the controls in turn, so the last row's values remain.
    ''' </summary>
    Sub Load_Dinamic_Dice(ByRef sender As Object, ByRef pCampos() As Windows.Forms.Control, ByVal pCriterio As String)

        Dim strTabela As String = ""
        Dim strColuna As String = ""
        Dim strConsulta As String = ""

        Dim rst As New ADODB.Recordset

        Try

            strTabela = Mod_Head.Normalize_Table_Name(sender.Name.ToString)

            strConsulta = "SELECT * FROM " & Clas_Main.Integracao.BD_Falcon & "." & strTabela & IIf(pCriterio.Trim <> "", " WHERE " & pCriterio, "")

            If Clas_MySQL.Query_Consult(strConsulta, rst) Then
                With rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            Do While Not rst.EOF
                                For Each Control_Loop As Windows.Forms.Control In pCampos
                                    strColuna = Mod_Head.Normalize_Column_Name(Control_Loop.Name.ToString)
                                    If TypeOf Control_Loop Is Windows.Forms.TextBox Then
                                        CType(Control_Loop, Windows.Forms.TextBox).Text = IIf(IsDBNull(rst.Fields(strColuna).Value), "", rst.Fields(strColuna).Value)
                                    ElseIf TypeOf Control_Loop Is Windows.Forms.CheckBox Then
                                        ' Only a stored value of 1 checks the box. NULL is read as
                                        ' 0, and any other value leaves it unchecked.
                                        CType(Control_Loop, Windows.Forms.CheckBox).Checked = IIf(IIf(IsDBNull(rst.Fields(strColuna).Value), 0, rst.Fields(strColuna).Value) = 1, True, False)
                                    ElseIf TypeOf Control_Loop Is Windows.Forms.DateTimePicker Then
                                        ' A NULL date is shown as 01/01/1900, the no-date value.
                                        CType(Control_Loop, Windows.Forms.DateTimePicker).Value = IIf(IsDBNull(rst.Fields(strColuna).Value), "01/01/1900", rst.Fields(strColuna).Value)
                                    End If
                                Next
                                rst.MoveNext()
                            Loop
                        End If
                        .Close()
                    End If
                End With
            End If

        Catch ex As Exception

            With Clas_MySQL.Adodb_Connection.Errors
                If .Count > 0 Then
                    MessageBox.Show("Erro: " & .Item(.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With

        Finally

            ' Runs whether or not the load failed, releasing the Recordset reference.
            rst = Nothing

        End Try

    End Sub

#End Region

End Module
