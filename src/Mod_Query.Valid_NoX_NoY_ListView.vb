' Checks whether a row in one of five element tables already holds the same pair of node
' coordinates. It also fills Windows Forms ListView and ImageList controls from a table whose name
' is derived from a control or list name. Each validation builds a SELECT against the schema in
' Clas_Main.Integracao.BD_Falcon, runs it through Clas_MySQL.Query_Consult into an ADODB
' recordset, and reports whether any row came back. The two loaders read only rows with ativo = 1,
' from the given schema or from Clas_MySQL.MySql_Schema_Name, and walk the recordset with MoveNext
' until EOF. The validations let exceptions propagate, while the loaders show them in a
' MessageBox.
Imports ADODB
Imports Falcon_Sup

Partial Public Module Mod_Query
#Region "Consulta"
#Region "Validações"
    ''' <summary>
    ''' Returns True when a row of CO_Table_Un_Regulador matches all four coordinates at once; a row
    ''' sharing only the f pair does not count. When Id &gt; 0 that row is excluded, so re-saving an
    ''' existing record does not match itself. For example, Id 12 appends "AND `id` &lt;&gt; 12",
    ''' while Id 0 checks against every row.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Unit_Regulator(Id As Long, F_NoX As Double, F_NoY As Double, C_NoX As Double, C_NoY As Double) As Boolean
        Valid_NoX_NoY_Exists_Unit_Regulator = False

        Dim _Sql As String = String.Empty
        Dim _Rst As New ADODB.Recordset
        Try
            ' Backticks are stripped from the schema and table names before they are wrapped in
            ' backticks, so a name cannot end the quoting early. Each coordinate is concatenated
            ' only after passing through Clas_Main.Set_Double_MySql.
            _Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Regulador.Replace("`", "") & "` " &
                   "WHERE `f_nox` = " & Clas_Main.Set_Double_MySql(F_NoX) &
                   "   AND `f_noy` = " & Clas_Main.Set_Double_MySql(F_NoY) &
                   "   AND `c_nox` = " & Clas_Main.Set_Double_MySql(C_NoX) &
                   "   AND `c_noy` = " & Clas_Main.Set_Double_MySql(C_NoY) &
                   IIf(Id > 0, "   AND `id` <> " & Id, "")

            ' The result is read only when Query_Consult returns True and leaves the recordset
            ' open; otherwise the function keeps the False set at its start.
            If Clas_MySQL.Query_Consult(_Sql, _Rst, True, True) Then
                With _Rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        Valid_NoX_NoY_Exists_Unit_Regulator = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
        Finally
            ' Runs on success and on exception. The recordset is closed above only on the open
            ' path, and here the reference is just dropped.
            _Rst = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same duplicate check as the regulator version, run against CO_Table_Un_Seccionador with the
    ''' f_ and c_ coordinate columns.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Unit_Disconnector(Id As Long, F_NoX As Double, F_NoY As Double, C_NoX As Double, C_NoY As Double) As Boolean
        Valid_NoX_NoY_Exists_Unit_Disconnector = False

        Dim _Sql As String = String.Empty
        Dim _Rst As New ADODB.Recordset
        Try
            _Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Un_Seccionador.Replace("`", "") & "` " &
                   "WHERE `f_nox` = " & Clas_Main.Set_Double_MySql(F_NoX) &
                   "   AND `f_noy` = " & Clas_Main.Set_Double_MySql(F_NoY) &
                   "   AND `c_nox` = " & Clas_Main.Set_Double_MySql(C_NoX) &
                   "   AND `c_noy` = " & Clas_Main.Set_Double_MySql(C_NoY) &
                   IIf(Id > 0, "   AND `id` <> " & Id, "")

            If Clas_MySQL.Query_Consult(_Sql, _Rst, True, True) Then
                With _Rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        Valid_NoX_NoY_Exists_Unit_Disconnector = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
        Finally
            _Rst = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same pattern, but the second pair of columns is s_nox/s_noy and the table is
    ''' CO_Table_Ramal_Ligacao. Id &gt; 0 again excludes the record being edited.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Call_Extension(Id As Long, F_NoX As Double, F_NoY As Double, S_NoX As Double, S_NoY As Double) As Boolean
        Valid_NoX_NoY_Exists_Call_Extension = False

        Dim _Sql As String = String.Empty
        Dim _Rst As New ADODB.Recordset
        Try
            _Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ramal_Ligacao.Replace("`", "") & "` " &
                   "WHERE `f_nox` = " & Clas_Main.Set_Double_MySql(F_NoX) &
                   "   AND `f_noy` = " & Clas_Main.Set_Double_MySql(F_NoY) &
                   "   AND `s_nox` = " & Clas_Main.Set_Double_MySql(S_NoX) &
                   "   AND `s_noy` = " & Clas_Main.Set_Double_MySql(S_NoY) &
                   IIf(Id > 0, "   AND `id` <> " & Id, "")

            If Clas_MySQL.Query_Consult(_Sql, _Rst, True, True) Then
                With _Rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        Valid_NoX_NoY_Exists_Call_Extension = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
        Finally
            _Rst = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Duplicate check on CO_Table_Segmento_Baixa_Tensao using the f_ and s_ coordinate pairs.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Segment_Low_Voltage(Id As Long, F_NoX As Double, F_NoY As Double, S_NoX As Double, S_NoY As Double) As Boolean
        Valid_NoX_NoY_Exists_Segment_Low_Voltage = False

        Dim _Sql As String = String.Empty
        Dim _Rst As New ADODB.Recordset
        Try
            _Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") & "` " &
                   "WHERE `f_nox` = " & Clas_Main.Set_Double_MySql(F_NoX) &
                   "   AND `f_noy` = " & Clas_Main.Set_Double_MySql(F_NoY) &
                   "   AND `s_nox` = " & Clas_Main.Set_Double_MySql(S_NoX) &
                   "   AND `s_noy` = " & Clas_Main.Set_Double_MySql(S_NoY) &
                   IIf(Id > 0, "   AND `id` <> " & Id, "")

            If Clas_MySQL.Query_Consult(_Sql, _Rst, True, True) Then
                With _Rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        Valid_NoX_NoY_Exists_Segment_Low_Voltage = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
        Finally
            _Rst = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Duplicate check on CO_Table_Segmento_Media_Tensao using the f_ and s_ coordinate pairs, with
    ''' the same Id exclusion rule.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Segment_Medium_Voltage(Id As Long, F_NoX As Double, F_NoY As Double, S_NoX As Double, S_NoY As Double) As Boolean
        Valid_NoX_NoY_Exists_Segment_Medium_Voltage = False

        Dim _Sql As String = String.Empty
        Dim _Rst As New ADODB.Recordset
        Try
            _Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` " &
                   "WHERE `f_nox` = " & Clas_Main.Set_Double_MySql(F_NoX) &
                   "   AND `f_noy` = " & Clas_Main.Set_Double_MySql(F_NoY) &
                   "   AND `s_nox` = " & Clas_Main.Set_Double_MySql(S_NoX) &
                   "   AND `s_noy` = " & Clas_Main.Set_Double_MySql(S_NoY) &
                   IIf(Id > 0, "   AND `id` <> " & Id, "")

            If Clas_MySQL.Query_Consult(_Sql, _Rst, True, True) Then
                With _Rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        Valid_NoX_NoY_Exists_Segment_Medium_Voltage = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
        Finally
            _Rst = Nothing
        End Try
    End Function
#End Region

#Region "ListView"
    'Carrega todos os registros em um ListView
    Public Sub Load_ListView_Single(ByRef ListView_Owner As System.Windows.Forms.ListView, Field_Id As String, Field_Description As String, Field_Checked As String, Optional Fields_View() As String = Nothing, Optional Fields_Order() As String = Nothing, _
                                    Optional Key_Image As Boolean = False, Optional Line_Break_Field_View As Boolean = False, Optional Criterion_Owner As String = "", Optional Width_Col As Integer = 500, Optional Schema_Name As String = "")
        ' The source table is Mod_Head.Normalize_Table_Name applied to the ListView's own Name, so
        ' the control's name decides which table is read. Each active row becomes one item whose
        ' key is the id converted to text, for example id 15 gives key "15".
        Dim _Id As Double = 0
        Dim _Item As String = ""
        Dim _Checked As Boolean = False
        Dim _Description_Exists As Boolean = False

        Dim _Field_Order As String = ""
        Dim _Sql As String = ""

        Dim _Rst As New ADODB.Recordset
        Dim _Aux_Table As String = ""

        Try
            With ListView_Owner
                'Limpa as colunas e itens do listview
                .Columns.Clear()
                ' Clearing first means repeated calls rebuild the list instead of appending to it.
                .Items.Clear()

                'Adiciona a coluna id e descrição
                .Columns.Add("Id", "Descrição", Width_Col)
            End With

            'Trata o nome do Schema no BD
            If Schema_Name.Trim.Length = 0 Then Schema_Name = Clas_MySQL.MySql_Schema_Name

            'Corrigi o nome da tabela
            _Aux_Table = Mod_Head.Normalize_Table_Name(ListView_Owner.Name)

            'Valida se a coluna existe
            If Field_Description.Trim.Length > 0 Then _Description_Exists = Mod_Structure_Table.Valid_Column_Exists(_Aux_Table, Field_Description, Schema_Name)

            ' Builds a comma-separated ascending sort list. For example, {"nome","codigo"} gives
            ' "`nome` ASC, `codigo` ASC". With Nothing or an empty array, no ORDER BY is added.
            If Fields_Order IsNot Nothing Then
                For Each _Field As String In Fields_Order
                    _Field_Order &= IIf(_Field_Order.Trim.Length > 0, ", ", "") & "`" & _Field.Replace("`", "") & "`" & " ASC"
                Next
            End If

            ' Criterion_Owner is inserted after " AND " as raw SQL, so callers pass a bare
            ' condition with no leading AND. Unlike the validations, schema and table are used
            ' here without backtick quoting.
            _Sql = "SELECT `lvw`.* " &
                   "  FROM " & Schema_Name & "." & _Aux_Table & " `lvw` " &
                   " WHERE `lvw`.`ativo` = 1 " &
                         IIf(Criterion_Owner.Trim <> "", " AND " & Criterion_Owner, "") &
                         IIf(_Field_Order.Trim <> "", " ORDER BY " & _Field_Order, "")

            If Clas_MySQL.Query_Consult(_Sql, _Rst, True, True) Then
                With _Rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        'Verifica se a consulta retornou algum registro
                        If .RecordCount > 0 Then
                            Do While Not _Rst.EOF
                                'Carrega o campos id
                                If Field_Id.Trim.Length > 0 Then
                                    ' Field_Id defaults to the id column when blank, and a NULL id
                                    ' becomes 0.
                                    _Id = Convert.ToDouble(IIf(IsDBNull(_Rst.Fields(Field_Id.Replace("`", "")).Value), 0, _Rst.Fields(Field_Id.Replace("`", "")).Value))
                                Else
                                    _Id = Convert.ToDouble(IIf(IsDBNull(_Rst.Fields("id").Value), 0, _Rst.Fields("id").Value))
                                End If

                                'Carrega o campos de descrição
                                If Field_Description.Trim.Length > 0 And _Description_Exists Then
                                    ' A custom description column is read only if it was found in
                                    ' the table; otherwise the descricao column is used, which
                                    ' must then exist.
                                    _Item = IIf(IsDBNull(_Rst.Fields(Field_Description.Replace("`", "")).Value), "", _Rst.Fields(Field_Description.Replace("`", "")).Value).ToString
                                Else
                                    _Item = IIf(IsDBNull(_Rst.Fields("descricao").Value), "", _Rst.Fields("descricao").Value).ToString
                                End If

                                'Carrega os campos na view
                                If Fields_View IsNot Nothing Then
                                    ' When Fields_View is supplied, its text replaces the
                                    ' description entirely. Columns missing from the table are
                                    ' skipped, and a separator is added only after non-blank text.
                                    ' For example, values "A1" and "Rua X" give "A1 - Rua X".
                                    _Item = ""
                                    For Each _Field As String In Fields_View
                                        ' Column existence is checked again for every row and
                                        ' every field, one Valid_Column_Exists call each time.
                                        If Mod_Structure_Table.Valid_Column_Exists(_Aux_Table, _Field, Schema_Name) Then
                                            If Not Line_Break_Field_View Then
                                                _Item &= IIf(_Item.Trim.Length > 0, " - ", "") & IIf(IsDBNull(_Rst.Fields(_Field.Replace("`", "")).Value), "", _Rst.Fields(_Field.Replace("`", "")).Value).ToString
                                            Else
                                                ' With Line_Break_Field_View set, each field goes on
                                                ' its own line instead of being joined with " - ".
                                                _Item &= IIf(_Item.Trim.Length > 0, vbNewLine, "") & IIf(IsDBNull(_Rst.Fields(_Field.Replace("`", "")).Value), "", _Rst.Fields(_Field.Replace("`", "")).Value).ToString
                                            End If
                                        End If
                                    Next
                                End If

                                'Carrega chacked apelas se o field foi informado 
                                If Field_Checked.Trim.Length > 0 Then _Checked = IIf(IIf(IsDBNull(_Rst.Fields(Field_Checked.Replace("`", "")).Value), 0, _Rst.Fields(Field_Checked.Replace("`", "")).Value) = 0, False, True)

                                'Adiciona os valores no listview
                                With ListView_Owner
                                    ' When Key_Image is set, the image key equals the id text, the
                                    ' same key Load_Imagem_List_From_Table gives each image. A
                                    ' ListView whose SmallImageList or LargeImageList was filled
                                    ' that way therefore shows each row's own picture.
                                    .Items.Add(_Id.ToString, _Item, IIf(Key_Image, _Id.ToString, ""))
                                    ' Nonzero stored values check the item, while 0 or NULL leave
                                    ' it unchecked. The item is found again by the key just added.
                                    If Field_Checked.Trim <> "" Then .Items.Item(_Id.ToString).Checked = _Checked
                                End With

                                'Proximo registro
                                _Rst.MoveNext()
                            Loop
                        End If
                        ' Closes only when the recordset was open; an empty result skips the loop
                        ' but still reaches this Close.
                        .Close()
                    End If
                End With
            End If
        Catch ex As Exception
            ' Errors are shown to the user rather than rethrown, so the caller cannot tell a
            ' failed load from an empty table.
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Covers an exception raised mid-loop, when the recordset is still open.
            If _Rst IsNot Nothing AndAlso _Rst.State = ADODB.ObjectStateEnum.adStateOpen Then _Rst.Close()
            _Rst = Nothing
        End Try
    End Sub

    'Carrega Imagens de um tabela com varias relações
    Public Sub Load_Imagem_List_From_Table(ByRef ImageList_Owner As System.Windows.Forms.ImageList, Name_ImageList As String, Field_Image As String, Optional Criterion_Owner As String = "", Optional Schema_Name As String = "")
        ' Fills ImageList_Owner from the table named by normalizing Name_ImageList, keying each
        ' image by its row id as text. Nothing is queried unless Field_Image names an existing
        ' column; in that case the list is just left cleared.
        Dim _Id As Double = 0
        Dim _Item As String = ""
        Dim _Img_Exists As Boolean = False

        Dim _Sql As String = ""

        Dim _Rst As New ADODB.Recordset
        Dim _Aux_Table As String = ""
        Try
            'Limpa as imagems do imageList
            ImageList_Owner.Images.Clear()

            'Trata o nome do Schema no BD
            If Schema_Name.Trim.Length = 0 Then Schema_Name = Clas_MySQL.MySql_Schema_Name

            'Corrigi o nome da tabela
            _Aux_Table = Mod_Head.Normalize_Table_Name(Name_ImageList)

            'Valida se a coluna existe
            If Field_Image.Trim.Length > 0 Then _Img_Exists = Mod_Structure_Table.Valid_Column_Exists(_Aux_Table, Field_Image, Schema_Name)

            If _Img_Exists Then
                ' Criterion_Owner is appended directly after "`ativo` = 1 " with no AND, so
                ' callers include their own leading AND or other trailing clause.
                _Sql = "SELECT * FROM " & Schema_Name & "." & _Aux_Table &
                       " WHERE `ativo` = 1 " & Criterion_Owner
                If Clas_MySQL.Query_Consult(_Sql, _Rst, True, True) Then
                    With _Rst
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            'Verifica se a consulta retornou algum registro
                            If .RecordCount > 0 Then
                                ' A NULL id becomes key "0". Mod_Head.Get_ImageList_Stream reads
                                ' the image from Field_Image of the current row, so it must be
                                ' called before MoveNext.
                                Do While Not _Rst.EOF
                                    'Recupera o id do registro
                                    _Id = Convert.ToDouble(IIf(IsDBNull(_Rst.Fields("id").Value), 0, _Rst.Fields("id").Value))

                                    'Carrega as imagems no ImageList
                                    ImageList_Owner.Images.Add(_Id.ToString, Mod_Head.Get_ImageList_Stream(_Rst, Field_Image))

                                    'Proximo registro
                                    _Rst.MoveNext()
                                Loop
                            End If
                            ' Closed only on the open path; the Finally block handles the case
                            ' where an exception occurred first.
                            .Close()
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            ' As in the ListView loader, failures end in a message box and leave whatever images
            ' were added before the error.
            MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If _Rst IsNot Nothing AndAlso _Rst.State = ADODB.ObjectStateEnum.adStateOpen Then _Rst.Close()
            _Rst = Nothing
        End Try
    End Sub
#End Region
#End Region
End Module
