' Loads map layer settings from two MySQL tables into the shared Layer and Layer_Dsh lists, and
' copies the address columns of a notable point row into text boxes on a form. Load_Cnf_Layer
' empties both lists and then runs the layer query and the dashboard query in turn on one
' recordset. It maps each column to a default when NULL and passes colour, pen, brush and label
' values through the Get_Tgis helpers. Copy_Address_Notable_Point turns the result's column names
' into text box names and writes each non-NULL value into the text box with that name. Both
' methods open their recordset through Falcon_Sup.Clas_MySQL.Query_Consult and close it when they
' are done.
Partial Public Module Mod_Query

    ''' <summary>
    ''' Rebuilds Layer and Layer_Dsh from the database. Columns are read by name, so each query must
    ''' return every column named below; a missing column or a value that cannot be converted
    ''' throws, and the Finally block still closes the recordset.
    ''' </summary>
    Public Sub Load_Cnf_Layer()
        Dim _MQry As String = String.Empty
        Dim _VId_Order As Integer = 0
        Dim _VId_Lay As Double = 0
        Dim _VDs_Lay As String = String.Empty
        Dim _VTable_Lay As String = String.Empty
        Dim _VTyp_Geom As String = String.Empty
        Dim _VId_Dsh As Double = 0
        Dim _VId_Rule As Double = 0
        Dim _VDs_Ru As String = String.Empty
        Dim _VScale_Min As Double = 0
        Dim _VScale_Max As Double = 0
        Dim _VZoom_Min As Double = 0
        Dim _VZoom_Max As Double = 0
        Dim _VVisible As Boolean = True
        '## Linha
        Dim _VLn_Color As UInteger = 0
        Dim _VLn_SmartSize As Integer = 0
        Dim _VLn_Width As Integer = 0
        Dim _VLn_Style As String = String.Empty
        Dim _VLn_Pattern As String = String.Empty
        '## Área
        Dim _VOl_Color As UInteger = 0
        Dim _VOl_Pattern As String = String.Empty
        Dim _VOl_Style As String = String.Empty
        '## Ponto
        Dim _VMk_OutLine_Width As Integer = 0
        Dim _VMk_Size As Integer = 0
        Dim _VMk_Color As UInteger = 0
        Dim _VMk_OutLine_Color As UInteger = 0
        '### Label
        Dim _VLb_Position As String = String.Empty
        Dim _VLb_Font_Size As Integer = 0
        Dim _VLb_Font_Name As String = String.Empty
        Dim _VLb_FontColor As UInteger = 0
        Dim _VLb_Alignment As String = String.Empty
        Dim _VLb_Color As UInteger = 0
        Dim _VLb_OutlineColor As UInteger = 0
        Dim _VLb_OutlineStyle As String = String.Empty
        Dim _VLb_Allocator As Boolean = True
        Dim _VLb_Field As String = String.Empty
        Dim _VLb_Visible As Boolean = True

        ' One recordset serves both queries; each block closes it before the next query reuses it.
        Dim _MRec As New ADODB.Recordset()

        Try
            ' Both lists are emptied first, so a repeated call replaces their contents instead of
            ' appending. If a query returns False, its list stays empty.
            Layer.Clear() : Layer_Dsh.Clear()
            '## Consultar camadas
            _MQry = "SELECT * FROM `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Cnf_Layer.Replace("`", "") & "` ORDER BY `ordem` ASC"
            ' Backticks are removed from the database and table names before they are wrapped in
            ' backticks, so a name cannot end its own quoting. When Query_Consult returns False
            ' the whole block is skipped.
            If Falcon_Sup.Clas_MySQL.Query_Consult(_MQry, _MRec, True, True) Then
                With _MRec
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        ' An empty result skips the loop, but the recordset is still closed below.
                        If .RecordCount > 0 Then
                            Do Until .EOF
                                ' IIf evaluates both branches and returns Object, which is then
                                ' converted implicitly to the variable's type. A NULL id becomes
                                ' 0, and a value that does not fit the type throws.
                                _VId_Lay = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                _VId_Order = IIf(IsDBNull(.Fields("ordem").Value), 0, .Fields("ordem").Value)
                                _VDs_Lay = IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value)
                                _VTable_Lay = IIf(IsDBNull(.Fields("table_layer").Value), "", .Fields("table_layer").Value)
                                ' A NULL geometry defaults to "Ponto" rather than empty, so every
                                ' layer row carries a geometry value.
                                _VTyp_Geom = IIf(IsDBNull(.Fields("geometria").Value), "Ponto", .Fields("geometria").Value)

                                ' Rows are added to the Layer list, emptied above, in the "ordem"
                                ' sequence.
                                Layer.Add(New Clas_Layer With {.Id = _VId_Lay, .Name = _VDs_Lay, .Table_Layer = _VTable_Lay, .Order = _VId_Order, .Geometry = _VTyp_Geom})

                                .MoveNext()
                            Loop
                        End If
                        .Close()
                    End If
                End With
            End If

            '## Consultar dashboards
            _MQry = "SELECT `t1`.* FROM `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Cnf_Layer_Dsh.Replace("`", "") & "` `t1`, `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Cnf_Layer.Replace("`", "") & "` `t2` WHERE `t1`.`id_cnf_layer` = `t2`.`id` ORDER BY `t2`.`ordem` ASC"
            ' The join on id_cnf_layer = t2.id keeps only style rows whose parent layer exists.
            ' Sorting by the parent's ordem puts Layer_Dsh in the same layer order as Layer. The
            ' SQL sets no order among several rows of the same layer.
            If Falcon_Sup.Clas_MySQL.Query_Consult(_MQry, _MRec, True, True) Then
                With _MRec
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            Do Until .EOF
                                ' _VId_Lay is reused here for the style row's own id, while
                                ' _VId_Dsh holds the id of the parent layer.
                                _VId_Lay = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                _VId_Dsh = IIf(IsDBNull(.Fields("id_cnf_layer").Value), 0, .Fields("id_cnf_layer").Value)
                                _VDs_Lay = IIf(IsDBNull(.Fields("ds_cnf_layer").Value), "", .Fields("ds_cnf_layer").Value)
                                _VId_Rule = IIf(IsDBNull(.Fields("id_cnf_layer_rules").Value), 0, .Fields("id_cnf_layer_rules").Value)
                                _VDs_Ru = IIf(IsDBNull(.Fields("ds_cnf_layer_rules").Value), "", .Fields("ds_cnf_layer_rules").Value)
                                ' NULL scale and zoom limits become 0, the same value a stored
                                ' zero would give.
                                _VScale_Min = IIf(IsDBNull(.Fields("minscale").Value), 0, .Fields("minscale").Value)
                                _VScale_Max = IIf(IsDBNull(.Fields("maxscale").Value), 0, .Fields("maxscale").Value)
                                _VZoom_Min = IIf(IsDBNull(.Fields("minzoom").Value), 0, .Fields("minzoom").Value)
                                _VZoom_Max = IIf(IsDBNull(.Fields("maxzoom").Value), 0, .Fields("maxzoom").Value)
                                ' Visibility defaults to True when NULL, so a row with no value is
                                ' shown.
                                _VVisible = IIf(IsDBNull(.Fields("visible").Value), True, .Fields("visible").Value)
                                '## Linha
                                _VLn_Color = IIf(IsDBNull(.Fields("ln_color").Value), 0, .Fields("ln_color").Value)
                                _VLn_SmartSize = IIf(IsDBNull(.Fields("ln_smartsize").Value), 0, .Fields("ln_smartsize").Value)
                                _VLn_Width = IIf(IsDBNull(.Fields("ln_width").Value), 0, .Fields("ln_width").Value)
                                _VLn_Style = IIf(IsDBNull(.Fields("ln_style").Value), "", .Fields("ln_style").Value)
                                _VLn_Pattern = IIf(IsDBNull(.Fields("ln_pattern").Value), "", .Fields("ln_pattern").Value)
                                '## Área
                                _VOl_Color = IIf(IsDBNull(.Fields("ln_outlinecolor").Value), 0, .Fields("ln_outlinecolor").Value)
                                _VOl_Pattern = IIf(IsDBNull(.Fields("ln_outlinepattern").Value), "", .Fields("ln_outlinepattern").Value)
                                _VOl_Style = IIf(IsDBNull(.Fields("ln_outlinestyle").Value), "", .Fields("ln_outlinestyle").Value)

                                '## Pontual
                                _VMk_OutLine_Width = IIf(IsDBNull(.Fields("mk_outlinewidth").Value), 0, .Fields("mk_outlinewidth").Value)
                                _VMk_Size = IIf(IsDBNull(.Fields("mk_size").Value), 0, .Fields("mk_size").Value)
                                _VMk_Color = IIf(IsDBNull(.Fields("mk_color").Value), 0, .Fields("mk_color").Value)
                                _VMk_OutLine_Color = IIf(IsDBNull(.Fields("mk_outlinecolor").Value), 0, .Fields("mk_outlinecolor").Value)

                                '## Label
                                _VLb_Position = IIf(IsDBNull(.Fields("lb_position").Value), "", .Fields("lb_position").Value)
                                _VLb_Font_Size = IIf(IsDBNull(.Fields("lb_font_size").Value), 0, .Fields("lb_font_size").Value)
                                _VLb_Font_Name = IIf(IsDBNull(.Fields("lb_font_name").Value), "", .Fields("lb_font_name").Value)
                                _VLb_FontColor = IIf(IsDBNull(.Fields("lb_fontcolor").Value), 0, .Fields("lb_fontcolor").Value)
                                _VLb_Alignment = IIf(IsDBNull(.Fields("lb_alignment").Value), "", .Fields("lb_alignment").Value)
                                _VLb_Color = IIf(IsDBNull(.Fields("lb_color").Value), 0, .Fields("lb_color").Value)
                                _VLb_OutlineColor = IIf(IsDBNull(.Fields("lb_outlinecolor").Value), 0, .Fields("lb_outlinecolor").Value)
                                _VLb_OutlineStyle = IIf(IsDBNull(.Fields("lb_outlinestyle").Value), "", .Fields("lb_outlinestyle").Value)
                                ' Label allocation and label visibility both default to True when
                                ' NULL, like visible above.
                                _VLb_Allocator = IIf(IsDBNull(.Fields("lb_allocator").Value), True, .Fields("lb_allocator").Value)
                                _VLb_Field = IIf(IsDBNull(.Fields("lb_field").Value), "", .Fields("lb_field").Value)
                                _VLb_Visible = IIf(IsDBNull(.Fields("lb_visible").Value), True, .Fields("lb_visible").Value)


                                ' Raw values are stored as read, except for colours, which go
                                ' through Get_TgisColor. Line and outline styles go through
                                ' Get_TgisPenStyle, patterns through Get_TgisBrushStyle, and label
                                ' position and alignment through their own converters.
                                Layer_Dsh.Add(New Clas_Layer_Dsh With {.Id = _VId_Lay,
                                                                          .Id_Cnf_Layer = _VId_Dsh,
                                                                          .Ds_Cnf_Layer = _VDs_Lay,
                                                                          .Id_Cnf_Layer_Rules = _VId_Rule,
                                                                          .Ds_Cnf_Layer_Rules = _VDs_Ru,
                                                                          .MinScale = _VScale_Min,
                                                                          .MaxScale = _VScale_Max,
                                                                          .MinZoom = _VZoom_Min,
                                                                          .MaxZoom = _VZoom_Max,
                                                                          .Visible = _VVisible,
                                                                          .Ln_Color = Get_TgisColor(_VLn_Color),
                                                                          .Ln_SmartSize = _VLn_SmartSize,
                                                                          .Ln_Width = _VLn_Width,
                                                                          .Ln_Style = Get_TgisPenStyle(_VLn_Style),
                                                                          .Ln_Pattern = Get_TgisBrushStyle(_VLn_Pattern),
                                                                          .Ln_OutlineColor = Get_TgisColor(_VOl_Color),
                                                                          .Ln_OutlinePattern = Get_TgisBrushStyle(_VOl_Pattern),
                                                                          .Ln_OutlineStyle = Get_TgisPenStyle(_VOl_Style),
                                                                          .Mk_OutlineWidth = _VMk_OutLine_Width,
                                                                          .Mk_Size = _VMk_Size,
                                                                          .Mk_Color = Get_TgisColor(_VMk_Color),
                                                                          .Mk_OutlineColor = Get_TgisColor(_VMk_OutLine_Color),
                                                                          .Lb_Position = Get_TgisLabelPosition(_VLb_Position),
                                                                          .Lb_Font_Size = _VLb_Font_Size,
                                                                          .Lb_Font_Name = _VLb_Font_Name,
                                                                          .Lb_FontColor = Get_TgisColor(_VLb_FontColor),
                                                                          .Lb_Alignment = Get_TgisLabelAlignment(_VLb_Alignment),
                                                                          .Lb_Color = Get_TgisColor(_VLb_Color),
                                                                          .Lb_OutlineColor = Get_TgisColor(_VLb_OutlineColor),
                                                                          .Lb_OutlineStyle = Get_TgisPenStyle(_VLb_OutlineStyle),
                                                                          .Lb_Allocator = _VLb_Allocator,
                                                                          .Lb_Field = _VLb_Field,
                                                                          .Lb_Visible = _VLb_Visible
                                                                          })

                                .MoveNext()
                            Loop
                        End If
                        ' The recordset is closed after each pass so the next call to
                        ' Query_Consult gets it back closed.
                        .Close()
                    End If
                End With
            End If
        Finally
            ' A recordset left open by an exception is closed here, and then the reference is
            ' dropped.
            If _MRec IsNot Nothing AndAlso _MRec.State = ADODB.ObjectStateEnum.adStateOpen Then _MRec.Close()
            _MRec = Nothing
        End Try
    End Sub

    '#########################################################################################################################
    '### Endereço, ponto notável, PK
    ''' <summary>
    ''' Preenche os controles referente ao Endereço, com base no código do ponto notável
    ''' </summary>
    ''' <param name="Control_Owner">Formulário dono dos controles</param>
    ''' <param name="Notable_Point">Caixa de texto com o código do ponto notável</param>
    Public Sub Copy_Address_Notable_Point(ByRef Control_Owner As Control, ByVal Notable_Point As Object)
        Dim _MQry As String = String.Empty
        Dim _MRec As New ADODB.Recordset()

        ' Holds the owner's direct child controls. The Find call below also searches nested
        ' containers.
        Dim Cont_Form As Control.ControlCollection = Control_Owner.Controls
        Dim Cont_text() As Control = Nothing
        Dim _VLista_Textbox As String = ""
        Dim _VTextBox_Names() As String = Nothing

        Try
            ' Notable_Point is typed Object, so .Text is late-bound. Any argument that is not a
            ' TextBox makes the method do nothing.
            If TypeOf Notable_Point Is TextBox Then
                If IsNumeric(Notable_Point.Text) Then
                    ' CLng turns the text into a whole number before it goes into the SQL. For
                    ' example, "12.7" gives 13 and "1e3" gives 1000, both accepted by IsNumeric.
                    _MQry = "SELECT `id_uf`,`sg_uf`,`ds_uf`,`id_cidade`,`ds_cidade`,`id_distrito`,`ds_distrito`,`id_bairro`,`ds_bairro`,`id_logradouro`,`ds_logradouro`  FROM `" & Falcon_Sup.Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel.Replace("`", "") & "` WHERE `id` = " & CLng(Notable_Point.Text)

                    If Falcon_Sup.Clas_MySQL.Query_Consult(_MQry, _MRec, True, True) Then
                        With _MRec
                            If .State = ADODB.ObjectStateEnum.adStateOpen Then
                                ' Only the current row, the first one returned, is copied.
                                If .RecordCount > 0 Then
                                    For _VInd As Integer = 0 To .Fields.Count - 1
                                        ' Each column name becomes a text box name. "Txt_" comes
                                        ' first, then the first two letters in proper case, then
                                        ' "_Cep", then the rest of the name from the third
                                        ' character, also in proper case. For id_uf this gives
                                        ' Txt_Id_Cep followed by the proper-cased tail "_uf". The
                                        ' comma is added only before the second and later names.
                                        _VLista_Textbox &= IIf(_VLista_Textbox.Trim.Length > 0, ",", "") & "Txt_" & StrConv(Left(.Fields(_VInd).Name.ToString, 2), VbStrConv.ProperCase) & "_Cep" & StrConv(Mid(.Fields(_VInd).Name.ToString, 3), VbStrConv.ProperCase)
                                    Next

                                    ' Split returns one name per field in field order, so index
                                    ' _VIt points to the same position in the names and in
                                    ' .Fields. This holds only while no column name contains a
                                    ' comma.
                                    _VTextBox_Names = Split(_VLista_Textbox, ",")

                                    For _VIt As Integer = _VTextBox_Names.GetLowerBound(0) To _VTextBox_Names.GetUpperBound(0)
                                        ' Find with searchAllChildren True searches nested
                                        ' containers too. It returns an empty array when nothing
                                        ' matches, and then the inner loop does nothing.
                                        Cont_text = Cont_Form.Find(_VTextBox_Names(_VIt).ToString, True)

                                        For Each itCont As Control In Cont_text
                                            If TypeOf (itCont) Is TextBox Then
                                                ' Find can return controls of other types or near
                                                ' matches, so the type and the name are checked
                                                ' again with = before writing.
                                                If CType(itCont, TextBox).Name.ToString = _VTextBox_Names(_VIt) Then
                                                    ' A NULL column leaves the text box unchanged
                                                    ' instead of clearing it.
                                                    If Not IsDBNull(.Fields(_VIt).Value) Then
                                                        CType(itCont, TextBox).Text = CStr(.Fields(_VIt).Value)
                                                    End If
                                                    ' Only the first matching text box is filled.
                                                    ' Further controls with the same name keep their
                                                    ' text.
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Next

                                End If
                                ' The recordset is closed only when it was opened.
                                .Close()
                            End If
                        End With
                    End If


                Else
                    ' A non-numeric code shows a message box and runs no query.
                    MessageBox.Show("")
                End If
            End If
        Finally
            ' The Finally block only drops the recordset reference. The recordset is closed on the
            ' success path above.
            _MRec = Nothing
        End Try
    End Sub

End Module
