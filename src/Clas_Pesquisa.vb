' Builds the column lists a search dialog needs from the search_setting configuration and opens
' Frm_Pesquisa_Simples with them. Assemble_Columns_Search_Setting and Monta_Colunas_Search_Setting
' each turn stored settings into parallel outputs: a two-column grid of friendly names and
' alignments, a list of column names, and a list of filter columns; the first also yields combo
' filters. Search_Table_Dinamic and Pesquisar_Tabela_Dinamico each call their matching builder.
' When it succeeds, they hand the arrays to a non-modal dialog owned by the calling form;
' otherwise they show a message and open Frm_Cadastro_Tabela_Pesquisa so the settings can be
' registered. The first pair prefers a vw_ companion object when one exists, while the second pair
' reads search_setting with its own SQL query.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Clas_Funcoes
Imports System.Windows.Forms
Imports ADODB
Imports System.Runtime.InteropServices

Public Class Clas_Pesquisa

#Region "Sub/Function"

    ''' <summary>
    ''' Function que monta as colunas de pesquisa da tabela
    ''' Usando a biblioteca search_setting (com view, se existir)
    ''' </summary>
    ''' <param name="Table_Name"></param>
    ''' <param name="Columns_Friend_Alignment">Vai receber o nome amigavel e o alinhamento da coluna - tipo grid</param>
    ''' <param name="Columns_Name">Vai receber a coluna sem amigavel (somente o nome da coluna)</param>
    ''' <param name="Columns_Filter">Vai receber as colunas de filtro</param>
    ''' <param name="Schema_Name"></param>
    ''' <param name="Type_Valid"></param>
    ''' <param name="Object_Type"></param>
    ''' <param name="Special_Andress"></param>
    ''' <param name="Columns_Filters_ComboBox">Vai receber coluna, nome amigavel e tipo de dado dos filtros combo</param>
    ''' <param name="Prefix"></param>
    ''' <param name="Using_View"></param>
    ''' <returns></returns>
    ''' <remarks>Utilizando o biblioteca "Search_Setting"</remarks>
    Public Shared Function Assemble_Columns_Search_Setting(ByVal Table_Name As String, _
                                                           ByRef Columns_Friend_Alignment(,) As String, _
                                                           ByRef Columns_Name() As String, _
                                                           ByRef Columns_Filter() As String, _
                                                           Optional ByVal Schema_Name As String = "", _
                                                           Optional ByVal Type_Valid As Integer = -1, _
                                                           Optional ByVal Object_Type As Boolean = True, _
                                                           Optional ByVal Special_Andress As Boolean = True, _
                                                           Optional ByRef Columns_Filters_ComboBox(,) As String = Nothing, _
                                                           Optional ByVal Prefix As Boolean = False, _
                                                           Optional ByVal Using_View As Boolean = True) As Boolean

        ' Gathers every setting into comma-joined strings first and splits them into the ByRef
        ' arrays only at the end, so the output parameters are written once, after all lookups
        ' have finished. Every lookup targets the vw_ object when it exists and Using_View is
        ' True, otherwise Table_Name with backticks removed.
        Dim lColumns_Name As String = String.Empty
        Dim lColumns_Friend As String = String.Empty
        Dim lColumns_Alignment As String = String.Empty
        Dim lColumns_Filter As String = String.Empty
        Dim lCombo_Columns As String = String.Empty
        Dim lCombo_Friend As String = String.Empty
        Dim lCombo_Data_Type As String = String.Empty
        ' The vw_ probe passes an empty schema argument, independent of Schema_Name; when
        ' Using_View is False its result is discarded just below.
        Dim lView_Name As String = IIf(Mod_Structure_Table.Valid_Table_Exists("vw_" & Table_Name.Replace("`", ""), ""), "vw_" & Table_Name.Replace("`", ""), "")
        Dim lSchema_Original As String = String.Empty
        Dim Arr_Columns() As String = Nothing
        Dim Arr_Combo_Columns() As String = Nothing

        ' Only negative values fall back to SS_Visible_Search; the default of 0 used by
        ' Search_Table_Dinamic is passed through unchanged.
        If Type_Valid < 0 Then Type_Valid = Mod_Search_Setting.SS_Visible_Search
        If Not Using_View Then lView_Name = String.Empty

        ' The caller's schema is kept before normalisation because the combo data type lookup uses
        ' it as given, while every search_setting lookup uses the normalised value.
        lSchema_Original = Schema_Name
        ' Normalisation runs in order: a schema containing Tables_Prefix collapses to
        ' Tables_Prefix; a blank one takes MySql_Schema_Name, collapsed the same way. Then Prefix,
        ' or a case-insensitive match with Integracao.BD_Almox, passes it through
        ' Get_Schema_Name_Prefix. Example: an empty Schema_Name with Prefix False ends as either
        ' MySql_Schema_Name or Tables_Prefix.
        Schema_Name = IIf(Schema_Name.Contains(Tables_Prefix), Tables_Prefix, Schema_Name)
        If Schema_Name.Trim.Length = 0 Then Schema_Name = IIf(MySql_Schema_Name.Contains(Tables_Prefix), Tables_Prefix, MySql_Schema_Name)
        If Prefix Then Schema_Name = Clas_Objetos.Get_Schema_Name_Prefix(Schema_Name)
        If Schema_Name.Trim.ToLower = Integracao.BD_Almox.ToLower Then Schema_Name = Clas_Objetos.Get_Schema_Name_Prefix(Schema_Name)

        'Colunas de pesquisa e colunas de filtro combo
        Arr_Columns = Split(Mod_Search_Setting.Get_Columns_Name_Table_Name(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Type_Valid, Schema_Name, Object_Type, Special_Andress), ",")
        ' Both the search list and this combo list come back with Object_Type and Special_Andress
        ' applied, so their entries are the expressions the dialog shows and filters on. The combo
        ' list is fetched with SS_Combo_Filter instead of Type_Valid.
        Arr_Combo_Columns = Split(Mod_Search_Setting.Get_Columns_Name_Table_Name(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Mod_Search_Setting.SS_Combo_Filter, Schema_Name, Object_Type, Special_Andress), ",")
        ' The lookups below take the plain column names, without the type prefix and address rewrites.
        Dim Arr_Keys() As String = Split(Mod_Search_Setting.Get_Columns_Name_Table_Name(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Type_Valid, Schema_Name, False, False), ",")
        ' The key arrays are read with the same counters as the expression arrays, so each pair
        ' must come back with the same length and order for names, alignments and friendly labels
        ' to line up.
        Dim Arr_Combo_Keys() As String = Split(Mod_Search_Setting.Get_Columns_Name_Table_Name(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Mod_Search_Setting.SS_Combo_Filter, Schema_Name, False, False), ",")

        ' Each column appends its expression to the name list and one entry each to the friendly
        ' and alignment lists. Only columns accepted by Valid_Column_Filter also join the filter
        ' list, and they join with their expression, not the plain key.
        For iCount As Integer = Arr_Columns.GetLowerBound(0) To Arr_Columns.GetUpperBound(0)
            lColumns_Name &= IIf(lColumns_Name.Trim.Length > 0, ",", "") & Arr_Columns(iCount)
            ' The alignment separator depends on the index rather than on the text already
            ' collected, so an empty alignment still occupies its own position.
            lColumns_Alignment &= IIf(iCount > 0, ",", "") & Mod_Search_Setting.Get_Alignment(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Arr_Keys(iCount), Schema_Name)
            lColumns_Friend &= IIf(lColumns_Friend.Trim.Length > 0, ",", "") & Mod_Search_Setting.Get_Column_Friend(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Arr_Keys(iCount), Schema_Name)
            If Mod_Search_Setting.Valid_Column_Filter(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Arr_Keys(iCount), Schema_Name) Then lColumns_Filter &= IIf(lColumns_Filter.Trim.Length > 0, ",", "") & Arr_Columns(iCount)
        Next

        ' Combo columns are kept only when Valid_Column_Combo_Filter accepts them, and each kept
        ' column appends to three lists in step: expression, friendly name and data type.
        For iCount As Integer = Arr_Combo_Columns.GetLowerBound(0) To Arr_Combo_Columns.GetUpperBound(0)
            If Mod_Search_Setting.Valid_Column_Combo_Filter(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Arr_Combo_Keys(iCount), Schema_Name) Then
                lCombo_Columns &= IIf(lCombo_Columns.Trim.Length > 0, ",", "") & Arr_Combo_Columns(iCount)
                lCombo_Friend &= IIf(lCombo_Friend.Trim.Length > 0, ",", "") & Mod_Search_Setting.Get_Column_Friend(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Arr_Combo_Keys(iCount), Schema_Name)
                ' The data type is read from the table structure with the schema as the caller
                ' passed it, not the normalised one.
                lCombo_Data_Type &= IIf(lCombo_Data_Type.Trim.Length > 0, ",", "") & Mod_Structure_Table.Get_Data_Type(IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), Arr_Combo_Keys(iCount), lSchema_Original)
            End If
        Next

        'Criando os arrays finais
        Columns_Filter = Split(lColumns_Filter, ",")
        ' An empty name list yields Nothing here, which makes the function return False. The
        ' filter list is never Nothing, because Split of an empty string gives one empty element.
        Columns_Name = IIf(lColumns_Name.Length > 0, Split(lColumns_Name, ","), Nothing)

        Dim Arr_Friend() As String = Split(lColumns_Friend, ",")
        Dim Arr_Alignment() As String = Split(lColumns_Alignment, ",")
        ' Grid layout: row i holds the friendly name in column 0 and the alignment in column 1.
        ' Example: friendly names "A,B" with alignments "X,Y" give (0,0)=A, (0,1)=X, (1,0)=B,
        ' (1,1)=Y.
        Dim Arr_Friend_Alignment(Arr_Friend.GetUpperBound(0), 1) As String
        For iCount As Integer = Arr_Friend.GetLowerBound(0) To Arr_Friend.GetUpperBound(0)
            Arr_Friend_Alignment(iCount, 0) = Arr_Friend(iCount)
            Arr_Friend_Alignment(iCount, 1) = Arr_Alignment(iCount)
        Next
        Columns_Friend_Alignment = Arr_Friend_Alignment

        Dim Arr_Combo() As String = Split(lCombo_Columns, ",")
        Dim Arr_Combo_Friend() As String = Split(lCombo_Friend, ",")
        Dim Arr_Combo_Data_Type() As String = Split(lCombo_Data_Type, ",")
        ' Rows hold expression, friendly name and data type in columns 0 to 2. With no accepted
        ' combo column, each Split returns one empty element, so the result is a single row of
        ' empty strings rather than Nothing.
        Dim Arr_Combo_Filters(Arr_Combo.GetUpperBound(0), 2) As String
        For iCount As Integer = Arr_Combo.GetLowerBound(0) To Arr_Combo.GetUpperBound(0)
            Arr_Combo_Filters(iCount, 0) = Arr_Combo(iCount)
            Arr_Combo_Filters(iCount, 1) = Arr_Combo_Friend(iCount)
            Arr_Combo_Filters(iCount, 2) = Arr_Combo_Data_Type(iCount)
        Next
        Columns_Filters_ComboBox = Arr_Combo_Filters

        ' Columns_Filter and Columns_Friend_Alignment are always assigned arrays above, so the
        ' result follows whether any search column was found.
        If Columns_Name IsNot Nothing And Columns_Filter IsNot Nothing And Columns_Friend_Alignment IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Pesquisar dinamico usando a Classe Pesquisa Simples
    ''' </summary>
    ''' <param name="Form_Owner"></param>
    ''' <param name="Method_Owner">Sub que solicitou a pesquisa para o retorno da mesma</param>
    ''' <param name="Table_Name"></param>
    ''' <param name="Criterion_Search"></param>
    ''' <param name="Search_Window_Title"></param>
    ''' <param name="Parameter_Search"></param>
    ''' <param name="Schema_Name"></param>
    ''' <param name="Type_Valid"></param>
    ''' <param name="Object_Type"></param>
    ''' <param name="Special_Andress"></param>
    ''' <param name="Prefix"></param>
    ''' <param name="Column_Special"></param>
    ''' <remarks>Nova classe Pesquisa Simples</remarks>
    Public Shared Sub Search_Table_Dinamic(ByVal Form_Owner As Form, _
                                           ByVal Method_Owner As String, _
                                           ByVal Table_Name As String, _
                                           Optional ByVal Criterion_Search As String = "", _
                                           Optional ByVal Search_Window_Title As String = "", _
                                           Optional ByVal Parameter_Search As Object = Nothing, _
                                           Optional ByVal Schema_Name As String = "", _
                                           Optional ByVal Type_Valid As Integer = 0, _
                                           Optional ByVal Object_Type As Boolean = True, _
                                           Optional ByVal Special_Andress As Boolean = True, _
                                           Optional ByVal Prefix As Boolean = False, _
                                           Optional ByVal Column_Special As String = "")

        ' Resolves the table's columns through Assemble_Columns_Search_Setting, always with
        ' Using_View True, and opens the search dialog with them. On failure it shows a message
        ' and opens the search-settings registration form instead.
        Dim lColumns_Friend_Alignment(,) As String = Nothing
        Dim lFilters_ComboBox(,) As String = Nothing
        Dim lColumns_Name() As String = Nothing
        Dim lColumns_Filter() As String = Nothing
        ' The table comment is read with an empty schema argument and only feeds the default
        ' window title.
        Dim lTable_Comment As String = Mod_Structure_Table.Get_Table_Comment(Table_Name.Replace("`", ""), "")
        ' Same vw_ probe as in Assemble_Columns_Search_Setting, repeated here so the dialog
        ' queries the same object whose columns were read.
        Dim lView_Name As String = IIf(Mod_Structure_Table.Valid_Table_Exists("vw_" & Table_Name.Replace("`", ""), ""), "vw_" & Table_Name.Replace("`", ""), "")

        ' A blank schema takes MySql_Schema_Name as is. The Tables_Prefix collapsing happens only
        ' inside Assemble_Columns_Search_Setting, because Schema_Name is passed ByVal, so the
        ' dialog receives the uncollapsed name in P14_Schema_Name.
        If Schema_Name.Trim.Length = 0 Then Schema_Name = MySql_Schema_Name

        'Monta as colunas que será exibida para configurar as colunas de pesquisa
        If Assemble_Columns_Search_Setting(Table_Name.Replace("`", ""), lColumns_Friend_Alignment, lColumns_Name, lColumns_Filter, Schema_Name, Type_Valid, Object_Type, Special_Andress, lFilters_ComboBox, Prefix, True) Then

            'Se existe as colunas criadas para ser manipuladas na tabela
            If lColumns_Name IsNot Nothing And lColumns_Filter IsNot Nothing Then

                ' Without an explicit title, the title becomes "Pesquisar: " followed by the table
                ' comment, or by "Geral" when the table has no comment.
                If Search_Window_Title.Trim.Length = 0 Then Search_Window_Title = "Pesquisar: " & IIf(lTable_Comment.Trim.Length > 0, lTable_Comment, "Geral")

                'Chama a classe nova de pesquisa
                Dim DLG As New Frm_Pesquisa_Simples With {.P0_Search_Window_Title = Search_Window_Title, _
                                                          .P1_Origin_Method = Method_Owner, _
                                                          .P2_Table_Name = IIf(lView_Name.Trim.Length = 0, Table_Name, lView_Name).Replace("`", ""), _
                                                          .P3_Optional_Criterion = Criterion_Search, _
                                                          .P4_Order_By = "", _
                                                          .P5_Columns_Friend_Alignment = lColumns_Friend_Alignment, _
                                                          .P6_Columns_Name = lColumns_Name, _
                                                          .P7_Columns_Filter = lColumns_Filter, _
                                                          .P8_Return_Result = True, _
                                                          .P9_Group_By = "", _
                                                          .P10_Return_Columns_Deal = 0, _
                                                          .P11_Return_Second_Parameter = CStr(Parameter_Search), _
                                                          .P12_Completed_Query = False, _
                                                          .P13_Filters_ComboBox = lFilters_ComboBox, _
                                                          .P14_Schema_Name = Schema_Name, _
                                                          .P16_Return_Third_Parameter = Column_Special}
                ' Show with an owner is non-modal, so this Sub returns at once. The dialog
                ' receives the caller's method name in P1_Origin_Method and Column_Special in
                ' P16_Return_Third_Parameter, with order and group clauses left empty.
                DLG.Show(Form_Owner)

            Else

                ' Fallback for missing columns or filters. The registration form opens for
                ' Schema_Name, and its Saved event calls Init_Search_Setting so the search
                ' settings are initialised again after each save.
                MessageBox.Show("Não foi defindo as colunas de pesquisa.", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Dim lpesquisaGeral As New Frm_Cadastro_Tabela_Pesquisa(Schema_Name)
                AddHandler lpesquisaGeral.Saved, Sub() Mod_Search_Setting.Init_Search_Setting()
                Call lpesquisaGeral.Show(Form_Owner)

            End If

        Else
            ' Reached when Assemble_Columns_Search_Setting returns False, meaning no search column
            ' was found for the table or view. It opens the same registration form with the same
            ' Saved handler.
            MessageBox.Show("Não existe a tabela de configuração de pesquisa, ou não foi cadastrado a tabela de pesquisa!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Dim lpesquisaGeral As New Frm_Cadastro_Tabela_Pesquisa(Schema_Name)
            AddHandler lpesquisaGeral.Saved, Sub() Mod_Search_Setting.Init_Search_Setting()
            Call lpesquisaGeral.Show(Form_Owner)
        End If

    End Sub

    ''' <summary>
    ''' Function que monta as colunas de pesquisa a tabela
    ''' Usando a biblioteca search_setting
    ''' </summary>
    ''' <param name="pData_Base_Search_Setting"></param>
    ''' <param name="pDataBase"></param>
    ''' <param name="pTabela"></param>
    ''' <param name="pstr_p6">Vai receber o nome da coluna e o nome amigavel da coluna - tipo grid</param>
    ''' <param name="pstr_p7">Vai receber a coluna sem amigavel (somente o nome da coluna)</param>
    ''' <param name="pstr_p8">Vai receber as colunas que o usuário configurou a opção visivel = true (Somente coluna, sem o nome amigavel)</param>
    ''' <param name="pSub_Grid">Se true pesquisa so coluna que são visiveis na sub-grid (Não usado)</param>
    ''' <returns></returns>
    ''' <remarks>Utilizando o biblioteca "Search_Setting"</remarks>
    Public Shared Function Monta_Colunas_Search_Setting(ByVal pData_Base_Search_Setting As String, _
                                                        ByVal pDataBase As String, _
                                                        ByVal pTabela As String, _
                                                        ByRef pstr_p6(,) As String, _
                                                        ByRef pstr_p7() As String, _
                                                        ByRef pstr_p8() As String, _
                                                        Optional ByVal pSub_Grid As Boolean = False) As Boolean

        ' Reads search_setting rows for one schema and table directly from
        ' pData_Base_Search_Setting, ordered by `order` then `id`, and splits them into grid, name
        ' and filter arrays. The ByRef outputs are assigned only when at least one row exists;
        ' otherwise they keep the caller's values and the result is False.
        Dim lRet As Boolean = False
        Dim lColumn_Name As String = ""
        Dim lColumn_friend As String = ""
        Dim lalignment As String = ""
        Dim lFilter As Boolean = False
        Dim lVisible_Grid As Boolean = True
        Dim lColunas_Tabela_Friend As String = ""
        Dim lColunas_Tabela_Alignment As String = ""
        Dim lColunas_Name As String = ""
        Dim lColunas_Filters As String = ""
        Dim lQuery As String = ""
        Dim lRs As New ADODB.Recordset

        Try
            ' When search_setting is absent from the settings database, nothing is read and the
            ' result stays False.
            If VerificaSeExisteTabela("`search_setting`", pData_Base_Search_Setting) Then
                ' Schema and table names lose their backticks, then have backslashes and single
                ' quotes doubled before being embedded as string literals in the WHERE clause.
                lQuery = "SELECT * FROM " & pData_Base_Search_Setting & ".`search_setting` " & _
                         "WHERE `schema_name` = '" & pDataBase.Replace("`", "").Replace("\", "\\").Replace("'", "''") & "' AND `table_name` = '" & pTabela.Replace("`", "").Replace("\", "\\").Replace("'", "''") & "' " & _
                         "ORDER BY `order` ASC, `id` ASC"

                ' Query_Consult fills lRs; the open-state check below guards the reads and the
                ' Close against a recordset that was not opened.
                If Query_Consult(lQuery, lRs, True, True) Then
                    With lRs
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            ' An empty result leaves lRet False, so callers treat an unconfigured
                            ' table the same way as a missing settings table.
                            If .RecordCount > 0 Then
                                lColunas_Tabela_Friend = ""
                                While Not .EOF
                                    'Get dados
                                    lColumn_Name = IIf(IsDBNull(.Fields("column_name").Value), "", .Fields("column_name").Value).ToString.Trim
                                    lColumn_friend = IIf(IsDBNull(.Fields("column_friend").Value), "", .Fields("column_friend").Value).ToString.Trim
                                    If lColumn_friend.Trim = "" Then
                                        lColumn_friend = lColumn_Name
                                    End If
                                    ' A null alignment defaults to "E", a null filter flag to
                                    ' False and a null visible_grid to False, so a row whose
                                    ' visibility is unset is left out of the grid lists.
                                    lalignment = IIf(IsDBNull(.Fields("alignment").Value), "E", .Fields("alignment").Value).ToString.Trim
                                    lFilter = IIf(IsDBNull(lRs.Fields("filter").Value), False, lRs.Fields("filter").Value)
                                    lVisible_Grid = IIf(IsDBNull(lRs.Fields("visible_grid").Value), False, lRs.Fields("visible_grid").Value)

                                    ' Only visible rows feed the friendly, alignment and name
                                    ' lists, in query order; the filter list is built separately
                                    ' below.
                                    If lVisible_Grid = True Then
                                        'Armazena todas as colunas de retorno
                                        lColunas_Tabela_Friend = lColunas_Tabela_Friend & IIf(lColunas_Tabela_Friend.Trim <> "", ",", "") & lColumn_friend
                                        lColunas_Tabela_Alignment = lColunas_Tabela_Alignment & IIf(lColunas_Name.Trim <> "", ",", "") & lalignment
                                        lColunas_Name = lColunas_Name & IIf(lColunas_Name.Trim <> "", ",", "") & lColumn_Name
                                    End If

                                    'Colunas filtros
                                    lColunas_Filters = lColunas_Filters & IIf(lFilter = True, IIf(lColunas_Filters.Trim <> "", ",", "") & lColumn_Name, "")

                                    .MoveNext()
                                End While

                                'Criando os arrays final e separando
                                Dim Arr_Column_Friend() As String = Split(lColunas_Tabela_Friend, ",")
                                Dim Arr_Column_Alignment() As String = Split(lColunas_Tabela_Alignment, ",")
                                Dim Arr_Column_Name() As String = Split(lColunas_Name, ",")
                                ' If no row has its filter flag set, this yields a single empty
                                ' element rather than Nothing, so the callers' Nothing checks
                                ' still pass.
                                Dim Arr_Filter() As String = Split(lColunas_Filters, ",")

                                ' Rows are sized from the friendly list; row i gets the friendly
                                ' name in column 0 and the alignment in column 1, the same layout
                                ' Assemble_Columns_Search_Setting produces.
                                Dim Arr_Columns_Alignment(UBound(Arr_Column_Friend), 1) As String
                                For iCount = 0 To UBound(Arr_Column_Friend)
                                    Arr_Columns_Alignment(iCount, 0) = Arr_Column_Friend(iCount)
                                    Arr_Columns_Alignment(iCount, 1) = Arr_Column_Alignment(iCount)
                                Next

                                pstr_p6 = Arr_Columns_Alignment
                                pstr_p7 = Arr_Column_Name
                                pstr_p8 = Arr_Filter

                                lRet = True
                            End If
                            .Close()
                        End If
                    End With
                End If
            End If

            Return lRet

        Catch ex As Exception
            ' Any exception raised during the existence check, the query or the field reads ends
            ' in False.
            Return False
        Finally

            ' This only drops the reference; the recordset is closed above only on the open-state
            ' path.
            lRs = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Pesquisar dinamico usando a Classe Pesquisa Simples
    ''' </summary>
    ''' <param name="pFormOrigem"></param>
    ''' <param name="pMetodoOrigem">Sub que solicitou a pesquisa para o retorno da mesma</param>
    ''' <param name="pData_Base_Search_Setting"></param>
    ''' <param name="pData_Base_Table"></param>
    ''' <param name="pTabela"></param>
    ''' <param name="pCriterioOpcional"></param>
    ''' <param name="pTituloPesquisa"></param>
    ''' <remarks>Nova classe Pesquisa Simples</remarks>
    Public Shared Sub Pesquisar_Tabela_Dinamico(ByVal pFormOrigem As Form, _
                                                ByVal pMetodoOrigem As String, _
                                                ByVal pData_Base_Search_Setting As String, _
                                                ByVal pData_Base_Table As String, _
                                                ByVal pTabela As String, _
                                                Optional ByVal pCriterioOpcional As String = "", _
                                                Optional ByVal pTituloPesquisa As String = "", _
                                                Optional ByVal pParametroOpcional As Object = Nothing)


        ' Counterpart of Search_Table_Dinamic that reads settings through
        ' Monta_Colunas_Search_Setting and takes the settings database and the table database
        ' separately. It passes no combo filters and no schema to the dialog.
        Dim lstr_p6(,) As String = Nothing
        Dim lstr_p7() As String = Nothing
        Dim lstr_p8() As String = Nothing
        ' The title is built on a copy. Below, the settings lookup uses pData_Base_Table collapsed
        ' to Tables_Prefix when it contains it, while the dialog queries the full
        ' pData_Base_Table.pTabela name.
        Dim lTituloPesquisa As String = pTituloPesquisa

        'Monta as colunas que será exibida para configurar as colunas de pesquisa
        If Monta_Colunas_Search_Setting(pData_Base_Search_Setting, IIf(pData_Base_Table.Contains(Tables_Prefix), Tables_Prefix, pData_Base_Table), pTabela, lstr_p6, lstr_p7, lstr_p8, False) Then

            'Se existe as colunas criadas para ser manipuladas na tabela
            If lstr_p7 IsNot Nothing And lstr_p8 IsNot Nothing Then

                ' A blank title is built from Clas_Main.Get_Table_Comment for this table and
                ' database.
                If lTituloPesquisa.Trim = "" Then
                    lTituloPesquisa = "Pesquisar: " & Clas_Main.Get_Table_Comment(pTabela, pData_Base_Table)
                End If
                If lTituloPesquisa.Trim = "" Then
                    lTituloPesquisa = "Pesquisa Geral"
                End If

                'Chama a classe nova de pesquisa
                Dim DLG As New Frm_Pesquisa_Simples With {.P0_Search_Window_Title = lTituloPesquisa, _
                                                          .P1_Origin_Method = pMetodoOrigem, _
                                                          .P2_Table_Name = pData_Base_Table & "." & pTabela, _
                                                          .P3_Optional_Criterion = pCriterioOpcional, _
                                                          .P4_Order_By = "", _
                                                          .P5_Columns_Friend_Alignment = lstr_p6, _
                                                          .P6_Columns_Name = lstr_p7, _
                                                          .P7_Columns_Filter = lstr_p8, _
                                                          .P8_Return_Result = True, _
                                                          .P9_Group_By = "", _
                                                          .P10_Return_Columns_Deal = 0, _
                                                          .P11_Return_Second_Parameter = CStr(pParametroOpcional), _
                                                          .P12_Completed_Query = False}
                ' Non-modal and owned by pFormOrigem. P2_Table_Name is qualified with the database
                ' here, whereas Search_Table_Dinamic passes a bare table or view name.
                DLG.Show(pFormOrigem)

            Else

                ' Unlike Search_Table_Dinamic, these fallbacks attach no Saved handler to the
                ' registration form, so a save made from here does not re-run Init_Search_Setting.
                MessageBox.Show("Não foi defindo as colunas de pesquisa.", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Dim lpesquisaGeral As New Frm_Cadastro_Tabela_Pesquisa(pData_Base_Table)
                Call lpesquisaGeral.Show(pFormOrigem)

            End If

        Else
            ' Reached when Monta_Colunas_Search_Setting returns False: the settings table is
            ' missing, it has no rows for this table, or an exception occurred while reading.
            MessageBox.Show("Não existe a tabela de configuração de pesquisa, ou não foi cadastrado a tabela de pesquisa!", Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Dim lpesquisaGeral As New Frm_Cadastro_Tabela_Pesquisa(pData_Base_Table)
            Call lpesquisaGeral.Show(pFormOrigem)
        End If

    End Sub

#End Region

End Class
