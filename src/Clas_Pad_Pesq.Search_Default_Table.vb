' Fills Windows Forms controls and list views from rows of MySQL tables read through ADODB
' recordsets. Localizar_Tabela_Padrao_1 builds a SELECT for one record by id, or for the neighbour
' of an id when navigating. It copies the id, the description and an optional sigla, instalacao or
' valor column into the first controls, then matches further controls to columns by their names.
' Preenche_Campos_Valor_Padrao puts a default id into an empty control and passes it to
' Id_Sub_Tabelas_LostFocus, which calls Localizar_Tabela_Padrao_1. Load_ListView_Simples lists
' active rows as id/description items, with the table name taken from the control's Name through
' Get_Table_Name; errors in all of them are shown in message boxes rather than raised.
Imports Falcon_Sup
Imports ADODB

Imports System.Windows.Forms

Partial Public Class Clas_Pad_Pesq



#Region " Localizar_Tabela_Padrao_1 "


    ''' <summary>
    ''' Loads one row into pCampos, where index 0 must be the id TextBox. pstr_Navega "Geral"
    ''' matches pId exactly, "Previous"/"Next" take the nearest id below/above pId, and
    ''' "First"/"Last" add no id condition, so they return the lowest/highest id passing the filter.
    ''' Any other value adds neither an id condition nor a LIMIT, and the first returned row is
    ''' used. pCriterio is appended right after the WHERE predicate, so it must be empty or start
    ''' with its own connector such as "AND ...".
    ''' </summary>
    Public Shared Sub Localizar_Tabela_Padrao_1(ByVal pId As Double, _
                                                ByVal pTabela As String, _
                                                ByRef pCampos() As System.Windows.Forms.Control, _
                                                Optional pstr_Navega As String = "Geral", _
                                                Optional pDataBase As String = "", _
                                                Optional pCriterio As String = "")

        ' The normalised name is used in the SELECT, and with backticks stripped it is compared
        ' against the special table names in the fill loop.
        Dim lStr_Table_Name As String = Normaliza_Table_Name(pTabela)

        Dim lbol_Exist_Table_Column_Sigla As Boolean = False
        Dim lbol_Exist_Table_Column_Instalacao As Boolean = False
        Dim lbol_Exist_Table_Column_Valor As Boolean = False
        Dim lbol_Exist_Table_Column_Ativo As Boolean = True

        Dim lstr_Value_String As String = ""
        Dim lbol_Value_Boolean As Boolean = False

        Dim lstr_Table_Campo_Id As String = ""
        Dim lstr_Table_Campo_Descricao As String = ""

        Dim istr_SQL_String As String = ""


        Dim oRecordSet As New Recordset

        Try

            ' An empty or blank pDataBase falls back to the default schema from Clas_MySQL.
            If pDataBase.Trim = "" Then pDataBase = Clas_MySQL.MySql_Schema_Name

            ' For this schema the id/description column names come from the istrTabela_Patrimonio
            ' fields, and the sigla/instalacao/valor flags stay False, so only pCampos(0) and
            ' pCampos(1) are filled from fixed columns.
            If pDataBase.Contains("patrimonio") Then
                '-------------------------------------------------------------------------------
                lstr_Table_Campo_Id = istrTabela_Patrimonio_Campo_Id_BD_Imob
                lstr_Table_Campo_Descricao = istrTabela_Patrimonio_Campo_Descricao_BD_Imob


            Else

                '-------------------------------------------------------------------------------
                lstr_Table_Campo_Id = "id"
                lstr_Table_Campo_Descricao = "descricao"

                '------------- Validações de Campos Existentes ----------------------------------------------
                lbol_Exist_Table_Column_Sigla = Valid_Exist_Column_Name(pDataBase, lStr_Table_Name, "sigla")
                lbol_Exist_Table_Column_Instalacao = Valid_Exist_Column_Name(pDataBase, lStr_Table_Name, "instalacao")
                lbol_Exist_Table_Column_Valor = Valid_Exist_Column_Name(pDataBase, lStr_Table_Name, "valor")
                '--------------------------------------------------------------------------------------------------

            End If   'If pDataBase.Contains("patrimonio") Then

            '--------------------------------------------------------------------------------------------------
            lbol_Exist_Table_Column_Ativo = Valid_Exist_Column_Name(pDataBase, lStr_Table_Name, "ativo")
            '--------------------------------------------------------------------------------------------------

            istr_SQL_String = "SELECT * FROM " & pDataBase & "." & lStr_Table_Name

            ' Example: pCriterio = "AND `tipo` = 2" gives "... WHERE `ativo` = 1 AND `tipo` = 2";
            ' without the leading AND the SQL would not parse.
            If lbol_Exist_Table_Column_Ativo Then
                istr_SQL_String = istr_SQL_String & " WHERE `ativo` = 1 " & pCriterio
            Else
                ' "1 = 1" keeps a WHERE clause present, so pCriterio and the id condition below
                ' can always be appended starting with AND.
                istr_SQL_String = istr_SQL_String & " WHERE 1 = 1 " & pCriterio
            End If

            If pstr_Navega = "Previous" _
            Or pstr_Navega = "Geral" _
            Or pstr_Navega = "Next" Then

                ' Backticks are stripped from the column name and added back once. Example: pId =
                ' 10 gives "AND `id` < 10" for Previous, "> 10" for Next and "= 10" for Geral.
                istr_SQL_String = istr_SQL_String & " AND `" & lstr_Table_Campo_Id.Replace("`", "") & "` " & IIf(pstr_Navega = "Previous", " < ", IIf(pstr_Navega = "Next", " > ", " = ")) & pId

            End If  'If pstr_Navega = "Previous" _

            If pstr_Navega = "Previous" Or pstr_Navega = "Last" Then
                ' Combined with "< pId", the descending order and LIMIT 0, 1 give the largest id
                ' below pId (e.g. 9 when pId is 10 and 9 is active). The ordering column is the
                ' literal `id`, not lstr_Table_Campo_Id.
                istr_SQL_String = istr_SQL_String & " ORDER BY `id` DESC LIMIT 0, 1"
            End If

            ' Ascending order with "> pId" gives the smallest id above pId; for First, with no id
            ' condition, it gives the lowest id overall.
            If pstr_Navega = "Next" Or pstr_Navega = "First" Then
                istr_SQL_String = istr_SQL_String & " ORDER BY `id` ASC LIMIT 0, 1"
            End If


            ' The recordset is read only when Query_Consult returns True; otherwise the controls
            ' are left untouched and no message is shown.
            If Clas_MySQL.Query_Consult(istr_SQL_String, oRecordSet, True, True) Then

                With oRecordSet
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then

                            '------------------ Preenchimento ----------------------------
                            CType(pCampos(0), TextBox).Text = IIf(IsDBNull(.Fields(lstr_Table_Campo_Id.Replace("`", "")).Value), 0, .Fields(lstr_Table_Campo_Id.Replace("`", "")).Value)

                            ' When a sigla, instalacao or valor column exists, pCampos(1) gets
                            ' that column and pCampos(2) the description. Otherwise pCampos(1)
                            ' gets the description and pCampos(2) is not written, so the array
                            ' must then be sized accordingly.
                            If lbol_Exist_Table_Column_Sigla Then
                                CType(pCampos(1), TextBox).Text = IIf(IsDBNull(.Fields("sigla").Value), "", .Fields("sigla").Value)
                                CType(pCampos(2), TextBox).Text = IIf(IsDBNull(.Fields(lstr_Table_Campo_Descricao.Replace("`", "")).Value), "", .Fields(lstr_Table_Campo_Descricao.Replace("`", "")).Value)

                            ElseIf lbol_Exist_Table_Column_Instalacao Then
                                CType(pCampos(1), TextBox).Text = IIf(IsDBNull(.Fields("instalacao").Value), "", .Fields("instalacao").Value)
                                CType(pCampos(2), TextBox).Text = IIf(IsDBNull(.Fields(lstr_Table_Campo_Descricao.Replace("`", "")).Value), "", .Fields(lstr_Table_Campo_Descricao.Replace("`", "")).Value)

                            ElseIf lbol_Exist_Table_Column_Valor Then
                                ' NULL becomes 0 before formatting; 1234.5 shows as "1,234.50"
                                ' under en-US and as "1.234,50" under a culture using comma
                                ' decimals.
                                CType(pCampos(1), TextBox).Text = Format(IIf(IsDBNull(.Fields("valor").Value), 0, .Fields("valor").Value), "#,##0.00")
                                CType(pCampos(2), TextBox).Text = IIf(IsDBNull(.Fields(lstr_Table_Campo_Descricao.Replace("`", "")).Value), "", .Fields(lstr_Table_Campo_Descricao.Replace("`", "")).Value)

                            Else
                                CType(pCampos(1), TextBox).Text = IIf(IsDBNull(.Fields(lstr_Table_Campo_Descricao.Replace("`", "")).Value), "", .Fields(lstr_Table_Campo_Descricao.Replace("`", "")).Value)
                            End If


                            ' Controls from index 3 onward are filled when the array has four or
                            ' more elements.
                            If UBound(pCampos) >= 3 Then

                                ' Each control's column name is its Name with "txt_" or "chk_"
                                ' removed and lowercased, e.g. "txt_Codigo" reads column "codigo".
                                ' Replace removes every occurrence, not only a prefix, and a name
                                ' without a matching column makes Fields throw.
                                For xLoop As Integer = 3 To UBound(pCampos)

                                    '----------------- TextBox ------------------------
                                    If TypeOf pCampos(xLoop) Is TextBox Then

                                        ' Each branch derives the column name the same way; the
                                        ' table comparisons only choose which branch runs, with
                                        ' backticks stripped from both sides.
                                        If lStr_Table_Name.Replace("`", "") = istrTabela_Segmento_Condutor.Replace("`", "") Then

                                            lstr_Value_String = IIf(IsDBNull(.Fields(CType(pCampos(xLoop), TextBox).Name.ToString.Replace("txt_", "").ToLower).Value), "", .Fields(CType(pCampos(xLoop), TextBox).Name.ToString.Replace("txt_", "").ToLower).Value)

                                        ElseIf _
                                            lStr_Table_Name.Replace("`", "") = istrTabela_Tipo_Potencia_Iluminacao.Replace("`", "") Then

                                            lstr_Value_String = IIf(IsDBNull(.Fields(CType(pCampos(xLoop), TextBox).Name.ToString.Replace("txt_", "").ToLower).Value), "", .Fields(CType(pCampos(xLoop), TextBox).Name.ToString.Replace("txt_", "").ToLower).Value)


                                        Else

                                            lstr_Value_String = IIf(IsDBNull(.Fields(CType(pCampos(xLoop), TextBox).Name.ToString.Replace("txt_", "").ToLower).Value), "", .Fields(CType(pCampos(xLoop), TextBox).Name.ToString.Replace("txt_", "").ToLower).Value)

                                        End If

                                        ' NULL columns leave the TextBox empty.
                                        CType(pCampos(xLoop), TextBox).Text = lstr_Value_String
                                        '----------------------------------------------------------------------------------------------------

                                        '----------------- CheckBox -----------------
                                    ElseIf TypeOf pCampos(xLoop) Is CheckBox Then
                                        ' NULL becomes False; a non-null value goes through the
                                        ' implicit Boolean conversion, so 0 is False and any other
                                        ' number True.
                                        lbol_Value_Boolean = IIf(IsDBNull(.Fields(CType(pCampos(xLoop), CheckBox).Name.ToString.Replace("chk_", "").ToLower).Value), False, .Fields(CType(pCampos(xLoop), CheckBox).Name.ToString.Replace("chk_", "").ToLower).Value)
                                        CType(pCampos(xLoop), CheckBox).Checked = lbol_Value_Boolean
                                        '----------------------------------------------------------------------------------------------------
                                    End If   'TypeOf pCampos(xLoop) Is TextBox Then

                                Next

                            End If   'If UBound(pCampos) >= 3 Then
                            '---------------------------------- Fim Preenchimento ----------------------------------

                        Else

                            ' With no row found, only an exact "Geral" lookup warns and resets;
                            ' navigating past the first or last record leaves the current values
                            ' on screen.
                            If _
                                pstr_Navega = "Geral" Then

                                '-------------------- 1a Msg 'Sem Registros' -------------------------------------------
                                MessageBox.Show("Registro inválido, tente outro!", Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                ' The reset happens only while the id box is enabled, and the id
                                ' is set to "0", not cleared, so later numeric checks still see a
                                ' number.
                                If pCampos(0).Enabled = True Then
                                    CType(pCampos(0), TextBox).Text = "0"
                                    CType(pCampos(1), TextBox).Clear()
                                    ' pCampos(2) is cleared only in the cases where the fill above
                                    ' writes the description there.
                                    If lbol_Exist_Table_Column_Sigla = True Or lbol_Exist_Table_Column_Instalacao = True Or
                                        lbol_Exist_Table_Column_Valor = True Then

                                        CType(pCampos(2), TextBox).Clear()
                                    End If

                                    If UBound(pCampos) >= 3 Then
                                        For xLoop As Integer = 3 To UBound(pCampos)
                                            ' Text boxes are cleared and check boxes unchecked, as
                                            ' the fill above reads both kinds from index 3.
                                            If TypeOf pCampos(xLoop) Is TextBox Then
                                                CType(pCampos(xLoop), TextBox).Clear()
                                            ElseIf TypeOf pCampos(xLoop) Is CheckBox Then
                                                CType(pCampos(xLoop), CheckBox).Checked = False
                                            End If
                                        Next

                                    End If   'If UBound(pCampos) >= 3 Then

                                    ' Focus returns to the id box so the user can type another id.
                                    CType(pCampos(0), TextBox).Focus()
                                End If
                            End If

                        End If   'If .RecordCount > 0 Then

                        ' Closing happens only for an open recordset; the reference is dropped in
                        ' Finally whether or not it was opened.
                        .Close()

                    End If   'If .State = ADODB.ObjectStateEnum.adStateOpen Then

                End With   'With oRecordSet

            End If   'If Clas_MySQL.Query_Consult(istr_SQL_String, oRecordSet, True, True) Then

        Catch ex As Exception
            ' Any failure, such as a bad cast, a missing column or a query error, is reported here
            ' and the method returns normally, so callers cannot tell that the fill failed.
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            oRecordSet = Nothing

        End Try

    End Sub


#End Region

#Region " Rotinas de Pesquisa "


    ''' <summary>
    ''' sender is late bound and must expose Text and Name. The schema is chosen from sender.Name,
    ''' and "_Cep_" is tested before the "_Cbo" suffix, so a name matching both reads the CEP
    ''' schema. The id stored is the one GetValorCampoTabela returns for the row with ativo = 1 and
    ''' padrao = 1.
    ''' </summary>
    Shared Sub Preenche_Campos_Valor_Padrao(ByRef sender As Object, _
                                            ByRef pCampos() As System.Windows.Forms.Control)

        ' Only exactly "" or "0" counts as no value; " 0" or "00" keeps the typed text.
        If CBool(sender.Text = "" Or sender.Text = "0") Then

            If _
                CBool(sender.Name.Contains("_Cep_")) Then

                '------------------------ CEP ----------------------------------------------------------------
                sender.Text = Clas_Main.GetValorCampoTabela("id", _
                                                  Clas_Main.Integracao.BD_Cep_Nss & "." & _
                                                  Get_Table_Name(sender.Name.ToString), _
                                                  "`ativo` = 1 AND `padrao` = 1", _
                                                  0, _
                                                  True)


            ElseIf _
                Right(sender.Name, 4) = "_Cbo" Then

                '------------------------ CBO ----------------------------------------------------------------
                sender.Text = Clas_Main.GetValorCampoTabela("id", _
                                                  Clas_Main.Integracao.BD_Cbo_Nss & "." & _
                                                  Get_Table_Name(sender.Name.ToString), _
                                                  "`ativo` = 1 AND `padrao` = 1", _
                                                  0, _
                                                  True)


            Else

                '------------------------ Tabelas Gerais -----------------------------------------------------
                sender.Text = Clas_Main.GetValorCampoTabela("id", _
                                                  Clas_Main.Integracao.BD_Falcon & "." & _
                                                  Get_Table_Name(sender.Name.ToString), _
                                                  "`ativo` = 1 AND `padrao` = 1", _
                                                  0, _
                                                  True)

            End If   'If CBool(sender.Name.Contains("_Cep_")) Then

        End If   'If sender.Text = "" Or sender.Text = "0" Then

        ' Non-numeric text counts as 0 and skips the lookup; any positive id, default or typed, is
        ' loaded into pCampos.
        If IIf(IsNumeric(sender.Text), sender.Text, 0) > 0 Then
            ' Passing pId = 0 makes the "differs from pId" check pass for every positive id, so
            ' the lookup always runs here.
            Id_Sub_Tabelas_LostFocus(sender, 0, pCampos, "")
        End If

    End Sub

    ''' <summary>
    ''' pId holds the id already shown; when the typed id equals it, no query is made.
    ''' </summary>
    Public Shared Sub Id_Sub_Tabelas_LostFocus(ByVal sender As Object, ByVal pId As Double, ByRef pCampos() As System.Windows.Forms.Control, Optional ByVal pstr_Criterio As String = "")
        ' Looks up the typed id in the general schema when it is positive and differs from pId.
        If IIf(IsNumeric(sender.Text), sender.Text, 0) > 0 Then
            ' The text already passed IsNumeric, so the conversion here should not fail.
            If pId <> Convert.ToDouble(sender.Text) Then
                ' The lookup always uses "Geral" navigation and the Clas_Main.Integracao.BD_Falcon
                ' schema, with the table name taken from sender.Name.
                Localizar_Tabela_Padrao_1(Convert.ToDouble(sender.Text), Get_Table_Name(sender.Name.ToString), pCampos, "Geral", Clas_Main.Integracao.BD_Falcon)
            End If
        ElseIf sender.Text.ToString.Trim.Length = 0 Then
            ' Blank text becomes "0"; non-numeric text that is not blank is left as typed.
            sender.Text = "0"
        End If
    End Sub


    '-------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------
    Shared Sub Load_ListView_Simples(ByRef pListView As System.Windows.Forms.ListView, _
                                     Optional pDataBase As String = "", _
                                     Optional pCriterio As String = "", _
                                     Optional pCampo_Id As String = "", _
                                     Optional pCampo_Descricao As String = "", _
                                     Optional pCampo_Checked As String = "", _
                                     Optional pKey_Image As Boolean = False, _
                                     Optional ByVal pCampos_Visao() As String = Nothing, _
                                     Optional ByVal pCampos_Order() As String = Nothing, _
                                     Optional pQuebra_Linha_Campo_Visao As Boolean = False, _
                                     Optional pTamanho As Integer = 500)

        ' The table is found from the ListView's Name through Get_Table_Name, so the control's
        ' naming decides what is listed.
        Dim lStr_Table_Name As String = ""

        Dim lDbl_Value_ID As Double = 0

        Dim lStr_Value_Descricao As String = ""
        Dim lbol_Value_Checked As Boolean = False

        Dim lbol_Campo_Descricao_Existir As Boolean = False

        Dim lStr_Campos_Order As String = ""

        Dim oRecordSet As New Recordset
        Dim lstr_sqlServidor As String = ""

        Try
            With pListView

                ' Columns and items are cleared on each call, so reloading replaces the list
                ' instead of appending to it.
                .Columns.Clear()
                .Items.Clear()

                ' A single column with key "Id" and header "Descrição" holds the item text;
                ' pTamanho sets its width, 500 by default.
                .Columns.Add("Id", "Descrição", pTamanho)

            End With

            If pDataBase.Trim = "" Then pDataBase = Clas_MySQL.MySql_Schema_Name

            '------------------------------------------------------------------------
            lStr_Table_Name = Get_Table_Name(pListView.Name.ToString)

            ' The description column is checked once; if it is missing, rows fall back to the
            ' "descricao" column.
            If pCampo_Descricao.Trim <> "" Then
                lbol_Campo_Descricao_Existir = Valid_Exist_Column_Name(pDataBase, lStr_Table_Name, pCampo_Descricao)
            End If


            '------------------------------------------------------------------------------
            If pCampos_Order IsNot Nothing Then
                ' Example: {"sigla", "descricao"} becomes "`sigla` ASC, `descricao` ASC";
                ' backticks in the input are removed before wrapping.
                For Each xCampo As String In pCampos_Order
                    lStr_Campos_Order = lStr_Campos_Order & IIf(lStr_Campos_Order.Trim <> "", ", ", "") &
                                        "`" & xCampo.Replace("`", "") & "`" & " ASC"
                Next
            End If

            ' Unlike Localizar_Tabela_Padrao_1, " AND " is added here, so pCriterio must not start
            ' with a connector. The `ativo` filter is not checked for existence, so the table must
            ' have that column.
            lstr_sqlServidor = "SELECT `lvw`.* FROM " & pDataBase & "." & lStr_Table_Name & " `lvw` WHERE `lvw`.`ativo` = 1 " &
                               IIf(pCriterio.Trim <> "", " AND " & pCriterio, "") &
                               IIf(lStr_Campos_Order.Trim <> "", " ORDER BY " & lStr_Campos_Order, "")
            '------------------------------------------------------------------------------


            If Clas_MySQL.Query_Consult(lstr_sqlServidor, _
                                    oRecordSet, True, True) Then


                With oRecordSet
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then

                            Do While Not .EOF

                                '-------------------------- Id ----------------------------------------------------
                                If pCampo_Id.Trim <> "" Then
                                    ' A NULL id becomes 0, which makes such rows share the item
                                    ' key "0".
                                    lDbl_Value_ID = Convert.ToDouble(IIf(IsDBNull(.Fields(pCampo_Id.Replace("`", "")).Value), 0, .Fields(pCampo_Id.Replace("`", "")).Value))
                                Else
                                    lDbl_Value_ID = Convert.ToDouble(IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value))
                                End If


                                '-------------------------- Descrição ---------------------------------------------
                                If pCampo_Descricao.Trim <> "" And lbol_Campo_Descricao_Existir Then
                                    ' ToString is applied after IIf because IIf returns Object.
                                    lStr_Value_Descricao = IIf(IsDBNull(.Fields(pCampo_Descricao.Replace("`", "")).Value), "", .Fields(pCampo_Descricao.Replace("`", "")).Value).ToString
                                Else
                                    lStr_Value_Descricao = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value).ToString
                                End If


                                '----------------------------------------------------------------------------------
                                '------------------------ Verifica Campos para Visao ----------------------------------
                                If pCampos_Visao IsNot Nothing Then
                                    ' A non-null pCampos_Visao replaces the description with the
                                    ' listed columns; columns that do not exist are skipped.
                                    ' Example: sigla "SP" and descricao "São Paulo" give "SP - São
                                    ' Paulo", or two lines when pQuebra_Linha_Campo_Visao is True.
                                    ' A separator is added only after non-blank text, so an empty
                                    ' first value leaves no leading separator.
                                    lStr_Value_Descricao = ""
                                    For Each xCampo As String In pCampos_Visao
                                        If Valid_Exist_Column_Name(pDataBase, lStr_Table_Name, xCampo) Then

                                            If pQuebra_Linha_Campo_Visao = False Then
                                                lStr_Value_Descricao = lStr_Value_Descricao & IIf(lStr_Value_Descricao.Trim <> "", " - ", "") &
                                                                       IIf(IsDBNull(.Fields(xCampo.Replace("`", "")).Value), "", .Fields(xCampo.Replace("`", "")).Value).ToString
                                            Else
                                                lStr_Value_Descricao = lStr_Value_Descricao & IIf(lStr_Value_Descricao.Trim <> "", vbCrLf, "") &
                                                                       IIf(IsDBNull(.Fields(xCampo.Replace("`", "")).Value), "", .Fields(xCampo.Replace("`", "")).Value).ToString
                                            End If

                                        End If   'If Valid_Exist_Column_Name(pDataBase, lStr_Table_Name, xCampo) Then

                                    Next   'For Each xCampo As String In pCampos_Visao

                                End If   'If pCampos_Visao IsNot Nothing Then
                                '---------------------------------------------------------------------------------------


                                '-------------------------- Checked -----------------------------------------------
                                If pCampo_Checked.Trim <> "" Then
                                    ' NULL and 0 are unchecked and any other value checked; the
                                    ' value is reassigned on every row whenever pCampo_Checked is
                                    ' set.
                                    lbol_Value_Checked = IIf(IIf(IsDBNull(.Fields(pCampo_Checked.Replace("`", "")).Value), 0, .Fields(pCampo_Checked.Replace("`", "")).Value) = 0, False, True)
                                End If
                                '----------------------------------------------------------------------------------

                                With pListView

                                    ' The item key is the id text, and with pKey_Image the same
                                    ' text is used as the image key, so the ImageList must hold
                                    ' images keyed by id.
                                    .Items.Add(lDbl_Value_ID.ToString, lStr_Value_Descricao, IIf(pKey_Image, lDbl_Value_ID.ToString, ""))

                                    ' Lookup by key finds the first item with that key, so with
                                    ' duplicate ids the check state lands on the earlier item.
                                    If pCampo_Checked.Trim <> "" Then .Items.Item(lDbl_Value_ID.ToString).Checked = lbol_Value_Checked

                                End With   'With pListView

                                ' The loop reads every row until EOF.
                                .MoveNext()
                            Loop

                        End If   'If .RecordCount > 0 Then

                        .Close()

                    End If   'If .State = ADODB.ObjectStateEnum.adStateOpen Then

                End With   'With oRecordSet

            End If   'If Clas_MySQL.Query_Consult(lstr_sqlServidor, oRecordSet, True, True) Then

        Catch ex As Exception
            ' Items added before a failure stay in the list, since the clearing happened at the
            ' start.
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK,
                Windows.Forms.MessageBoxIcon.Error)
        Finally
            oRecordSet = Nothing
        End Try

    End Sub

#End Region


End Class
