Imports System.Drawing
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms

''' <summary>Map settings: layers and styles, per-user display, conversions, coordinates, symbol files.</summary>
Public Class MapTests

    ''' <summary>
    ''' Only the connection is opened here; each test clears and fills the tables it reads itself.
    ''' </summary>
    Public Sub New()
        Db.Open()
    End Sub

    <Fact>
    Public Sub Layer_Configuration_Loads_Once_Per_Call_And_Answers_Style_Queries()
        ' The four layer tables are emptied so the loads see only the rows inserted below.
        For Each T As String In {"cnf_layer", "cnf_layer_dsh", "cnf_layer_rules", "cnf_layer_rules_det"}
            Db.Exec("DELETE FROM `falcon`.`" & T & "`")
        Next
        ' Layer 11 has ordem 2 and layer 12 has ordem 1. The names expected later come out as
        ' Segmentos MT first, so layers are ordered by ordem, not by id.
        Db.Exec("INSERT INTO `falcon`.`cnf_layer` (`id`, `ordem`, `descricao`, `table_layer`, `geometria`) VALUES (11, 2, 'Reguladores', 'un_regulador', 'Ponto'), (12, 1, 'Segmentos MT', 'segmento_media_tensao', 'Linha')")
        ' Layer 11 under rule 21 names a style in every text column and leaves visible NULL. Layer
        ' 12 under rule 0 leaves nearly everything NULL so its getters show the defaults.
        Db.Exec("INSERT INTO `falcon`.`cnf_layer_dsh` (`id_cnf_layer`, `ds_cnf_layer`, `id_cnf_layer_rules`, `ds_cnf_layer_rules`, `maxscale`, `visible`, `ln_color`, `ln_style`, `ln_pattern`, `lb_position`, `lb_font_name`, `lb_alignment`, `lb_field`, `lb_visible`) " &
                "VALUES (11, 'Reguladores', 21, 'Ativos', 5000, NULL, 4278190335, 'Dash', 'Cross', 'DownLeft', 'Arial', 'Center', 'descricao', 0), (12, 'Segmentos MT', 0, NULL, NULL, 1, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL)")
        Db.Exec("INSERT INTO `falcon`.`cnf_layer_rules` (`id`, `descricao`, `id_cnf_layer`, `ds_cnf_layer`) VALUES (21, 'Ativos', 11, 'Reguladores')")
        ' Rule 21 has two detail lines, each with its own column id, column name and operator.
        Db.Exec("INSERT INTO `falcon`.`cnf_layer_rules_det` (`id_cnf_layer_rules`, `ds_cnf_layer_rules`, `id_column_name`, `column_name`, `operador`) VALUES (21, 'Ativos', 3, 'id_situacao', '='), (21, 'Ativos', 4, 'ativo', '<>')")

        ' Each load is called twice. The counts of two display rows and one rule checked below
        ' show that a second load replaces the cached lists rather than appending to them.
        Mod_Query.Load_Cnf_Layer()
        Mod_Query.Load_Cnf_Layer()
        Mod_Query.Load_Cnf_Layer_Rules()
        Mod_Query.Load_Cnf_Layer_Rules()

        Assert.Equal(New String() {"Segmentos MT", "Reguladores"}, Clas_Layer.Set_Layer_Names_String_Array())
        ' The table name is matched without regard to case, and un_regulador is second in ordem
        ' order, so its index is 1.
        Assert.Equal(1, Clas_Layer.Get_Layer_Index("UN_REGULADOR"))
        ' Index 0 is the first layer by ordem, Segmentos MT, which is stored as Linha.
        Assert.Equal("Linha", Clas_Layer.Get_Layer_Geometry(0))
        Assert.Equal(2, Clas_Objetos.Layer_Dsh.Count)
        ' The visible column of this row is NULL, yet the layer reads as visible.
        Assert.True(Clas_Layer_Dsh.Get_Layer_Dsh_Visible(11, 21))
        ' lb_visible 0 reads as False.
        Assert.False(Clas_Layer_Dsh.Get_Layer_Dsh_Lb_Visible(11, 21))
        Assert.Equal(5000.0, Clas_Layer_Dsh.Get_Layer_Dsh_MaxScale(11, 21))
        ' The number stored in ln_color comes back through ToARGB as &HFF0000FF.
        Assert.Equal(&HFF0000FFUI, Clas_Layer_Dsh.Get_Layer_Dsh_Ln_Color(11, 21).ToARGB())
        Assert.Equal(TGIS_PenStyle.Dash, Clas_Layer_Dsh.Get_Layer_Dsh_Ln_Style(11, 21))
        Assert.Equal(TGIS_BrushStyle.Cross, Clas_Layer_Dsh.Get_Layer_Dsh_Ln_Pattern(11, 21))
        Assert.Equal(TGIS_LabelPosition.DownLeft, Clas_Layer_Dsh.Get_Layer_Dsh_Lb_Position(11, 21))
        Assert.Equal(TGIS_LabelAlignment.Center, Clas_Layer_Dsh.Get_Layer_Dsh_Lb_Alignment(11, 21))
        Assert.Equal("Arial", Clas_Layer_Dsh.Get_Layer_Dsh_Lb_Font_Name(11, 21))
        Assert.Equal("descricao", Clas_Layer_Dsh.Get_Layer_Dsh_Lb_Field(11, 21))
        ' Rule 99 has no row for layer 11; the concatenation is empty only if both the font name
        ' and the field come back empty.
        Assert.Equal("", Clas_Layer_Dsh.Get_Layer_Dsh_Lb_Font_Name(11, 99) & Clas_Layer_Dsh.Get_Layer_Dsh_Lb_Field(11, 99))
        ' Styles stored as NULL or as text that names no style fall back to the defaults the conversions give.
        Assert.Equal(TGIS_PenStyle.Solid, Clas_Layer_Dsh.Get_Layer_Dsh_Ln_OutlineStyle(11, 21))
        ' Layer 12 stored NULL as its label position, which gives UpRight.
        Assert.Equal(TGIS_LabelPosition.UpRight, Clas_Layer_Dsh.Get_Layer_Dsh_Lb_Position(12, 0))

        ' Only one rule is cached even though the rules were loaded twice.
        Assert.Equal(1, Clas_Objetos.Layer_Rules.Count)
        Assert.Equal(21, Clas_Layer_Rules.Get_Clas_Layer_Rules_Id(11))
        ' Both detail lines of rule 21 contribute a column. They are sorted before comparing
        ' because they arrive in no set order.
        Dim Columns As String() = Clas_Layer_Rules_Det.Get_Clas_Layer_Rules_Det_Columns(11, 21)
        Assert.Equal(New String() {"ativo", "id_situacao"}, Columns.OrderBy(Function(C) C).ToArray())
        ' Lines of one rule come in no set order; operator and column id come from the same first line.
        Dim First As String = Clas_Layer_Rules_Det.Get_Clas_Layer_Rules_Det_Column_Name(11, 21)
        ' The single-value getter returns the same line that comes first in the column array.
        Assert.Equal(Columns(0), First)
        ' Operator and column id follow whichever line came first: ativo pairs with <> and 4,
        ' id_situacao with = and 3. The column id comes back as a Double.
        Assert.Equal(If(First = "ativo", "<>", "="), Clas_Layer_Rules_Det.Get_Clas_Layer_Rules_Det_Math_Operator(11, 21))
        Assert.Equal(If(First = "ativo", 4.0, 3.0), Clas_Layer_Rules_Det.Get_Clas_Layer_Rules_Det_Id_Column_Name(11, 21))
    End Sub

    ' Lookups of what is not loaded
    <Fact>
    Public Sub Layer_Lookups_Of_An_Unknown_Layer_Give_Their_Not_Found_Values()
        Db.Exec("DELETE FROM `falcon`.`cnf_layer`")
        ' This layer row stores NULL geometry.
        Db.Exec("INSERT INTO `falcon`.`cnf_layer` (`id`, `ordem`, `descricao`, `table_layer`, `geometria`) VALUES (31, 1, 'Postes', 'ponto_notavel', NULL)")
        Mod_Query.Load_Cnf_Layer()
        ' Looked up by table name, a NULL geometry reads as Ponto.
        Assert.Equal("Ponto", Clas_Layer.Get_Layer_Geometry("ponto_notavel"))
        ' The two lookups use different not-found values: an index of -1 and an id of 0.
        Assert.Equal(-1, Clas_Layer.Get_Layer_Index("nada"))
        Assert.Equal(0, Clas_Layer.Get_Layer_Id("nada"))
        ' Rules are not reloaded here, and no cached rule belongs to layer 31, so the rule id is
        ' 0.
        Assert.Equal(0, Clas_Layer_Rules.Get_Clas_Layer_Rules_Id(31))
        ' With no display row for layer 31 and rule 1, the layer reads as not visible, unlike a
        ' loaded row whose visible column is NULL.
        Assert.False(Clas_Layer_Dsh.Get_Layer_Dsh_Visible(31, 1))
    End Sub

    <Fact>
    Public Sub User_Display_Settings_Are_Saved_Once_And_Put_On_The_Map_Controls()
        ' The stored row of id_user 7 is removed, and a fresh settings object replaces the shared
        ' one so the load starts from nothing.
        Db.Exec("DELETE FROM `falcon`.`cnf_user_dsh` WHERE `id_user` = 7")
        Clas_Objetos.User_Table = New Clas_Objetos.Cnf_user_dsh
        Mod_Query.Load_Cnf_User_Dsh()
        ' With no stored row, the load leaves the back colour as Black.
        Assert.Equal("Black", Clas_Objetos.User_Table.Vd_backcolor)

        ' The save runs through Ui.Run_Answering, and its message text is collected in
        ' Ui.Messages, where the success text is expected.
        Ui.Run_Answering(AddressOf Mod_Query.Save_Cnf_User_Dsh)
        Assert.Contains(Ui.Messages, Function(M) M.Contains("Registro salvo com sucesso."))
        Clas_Objetos.User_Table.Vd_backcolor = "Navy"
        ' The second save, made after the back colour changed, must update the same row, so the
        ' count stays at one.
        Ui.Run_Answering(AddressOf Mod_Query.Save_Cnf_User_Dsh)
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM `falcon`.`cnf_user_dsh` WHERE `id_user` = 7")))

        ' A new object is loaded again so the values below come from the saved row; a positive Id
        ' shows the row was found.
        Clas_Objetos.User_Table = New Clas_Objetos.Cnf_user_dsh
        Mod_Query.Load_Cnf_User_Dsh()
        Assert.True(Clas_Objetos.User_Table.Id > 0)
        Dim Viewer As New TGIS_ViewerWnd, Rose As New TGIS_ControlNorthArrow, Scale As New TGIS_ControlScale
        ' The loaded user settings are applied to the viewer, the north arrow and the scale
        ' control together.
        Clas_Objetos.Initialize_TatukGis_ViewerWnd(Viewer, Rose, Scale)

        ' Navy, saved before the reload, reaches the viewer's back colour.
        Assert.Equal(Color.Navy.ToArgb(), Viewer.BackColor.ToArgb())
        ' The test never sets the remaining values, so they are whatever the saved row carried for
        ' a user with no earlier settings.
        Assert.Equal(&HFF0000FF, Viewer.SelectionColor.ToArgb())
        Assert.False(Viewer.SelectionOutlineOnly)
        Assert.Equal(110, Viewer.SelectionWidth)
        Assert.Equal(Color.Gainsboro.ToArgb(), Rose.Color1.ToArgb())
        Assert.Equal(6, Rose.Style)
        Assert.True(Rose.Transparent)
        Assert.True(Rose.Font.Bold)
        Assert.False(Rose.Font.Italic)
        Assert.True(Scale.Transparent)
        Assert.True(Scale.Font.Bold)
        Assert.Equal(Color.White.ToArgb(), Scale.DividerColor1.ToArgb())
    End Sub

    <Fact>
    Public Sub Colours_And_Styles_Convert_Both_Ways()
        ' A colour name gives the named Color, while eight hex digits are read as alpha, red,
        ' green and blue.
        Assert.Equal(Color.Red, Clas_Objetos.Get_DrawingColor("Red"))
        Assert.Equal(&HFF0000FF, Clas_Objetos.Get_DrawingColor("ff0000ff").ToArgb())
        ' Hex text and a colour name both convert to the same TGIS value; Lime is opaque pure
        ' green, so both give &HFF00FF00.
        Assert.Equal(&HFF00FF00UI, Clas_Objetos.Get_Argb_DrawingColor_To_TgisColor("ff00ff00"))
        Assert.Equal(&HFF00FF00UI, Clas_Objetos.Get_Argb_DrawingColor_To_TgisColor("Lime"))
        ' The reverse conversion writes the value as eight hex digits in alpha, red, green, blue
        ' order.
        Assert.Equal("80102030", Clas_Objetos.Get_Name_Color_TgisColor_To_DrawingColor(&H80102030UI))
        ' &H80102030 becomes alpha &H80, red &H10, green &H20 and blue &H30. Converting back gives
        ' the same number, so the byte order holds both ways.
        Dim Drawn As Color = Clas_Objetos.Get_TgisColor_Argb_To_DrawingColor(&H80102030UI)
        Assert.Equal(Color.FromArgb(&H80, &H10, &H20, &H30), Drawn)
        Assert.Equal(&H80102030UI, Clas_Objetos.Get_DrawingColor_To_TgisColor(Drawn).ToARGB())

        ' Every pen style must survive a trip through its name and back.
        For Each Style As TGIS_PenStyle In [Enum].GetValues(GetType(TGIS_PenStyle))
            Assert.Equal(Style, Clas_Objetos.Get_TgisPenStyle(Clas_Objetos.Get_TgisPenStyle_Name(Style)))
        Next
        Assert.Equal(TGIS_BrushStyle.DiagCross, Clas_Objetos.Get_TgisBrushStyle(Clas_Objetos.Get_TgisBrushStyle_Name(TGIS_BrushStyle.DiagCross)))
        Assert.Equal(TGIS_LabelPosition.MiddleLeft, Clas_Objetos.Get_TgisLabelPosition(Clas_Objetos.Get_TgisLabelPosition_Name(TGIS_LabelPosition.MiddleLeft)))
        Assert.Equal(TGIS_LabelAlignment.Follow, Clas_Objetos.Get_TgisLabelAlignment(Clas_Objetos.Get_TgisLabelAlignment_Name(TGIS_LabelAlignment.Follow)))
        ' Text that names no style gives each conversion's own default.
        Assert.Equal(TGIS_PenStyle.Solid, Clas_Objetos.Get_TgisPenStyle("tracejado"))
        ' Empty text names no brush style, so it gives Solid.
        Assert.Equal(TGIS_BrushStyle.Solid, Clas_Objetos.Get_TgisBrushStyle(""))
        Assert.Equal(TGIS_LabelPosition.UpRight, Clas_Objetos.Get_TgisLabelPosition("x"))
        Assert.Equal(TGIS_LabelAlignment.Single, Clas_Objetos.Get_TgisLabelAlignment("x"))
    End Sub

    ' The combos
    <Fact>
    Public Sub Style_Font_And_Field_Combos_Are_Filled()
        Dim Combo As New ComboBox
        Combo.Items.Add("velho")
        ' The item added beforehand is gone afterwards, so loading clears the combo before filling
        ' it with the enum names in declaration order.
        Clas_Objetos.Load_Tgis_PenStyle_In_ComboBox(Combo)
        Assert.Equal([Enum].GetNames(GetType(TGIS_PenStyle)), Combo.Items.Cast(Of String)().ToArray())
        Assert.Equal(ComboBoxStyle.DropDownList, Combo.DropDownStyle)
        Clas_Objetos.Load_Tgis_BrushStyle_In_ComboBox(Combo)
        Assert.Contains("DiagCross", Combo.Items.Cast(Of String)())
        Clas_Objetos.Load_Tgis_LabelPosition_In_ComboBox(Combo)
        Assert.Contains("DownLeft", Combo.Items.Cast(Of String)())
        Clas_Objetos.Load_Tgis_LabelAlignment_In_ComboBox(Combo)
        Assert.Contains("Single", Combo.Items.Cast(Of String)())
        ' One item per installed font family is expected.
        Clas_Objetos.Load_FontFamily_In_ComboBox(Combo)
        Assert.Equal(FontFamily.Families.Length, Combo.Items.Count)

        ' The table structure cache is loaded first, because the field combo takes its column
        ' names from it.
        Mod_Structure_Table.Init_Thread_Table_Structure()
        Clas_Objetos.Load_Tables_Fields_In_ComboBox(Combo, "cnf_layer")
        ' The columns come in table order, and the font names loaded before are cleared.
        Assert.Equal(New String() {"id", "ordem", "descricao", "table_layer", "geometria"}, Combo.Items.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub Coordinates_Are_Read_Named_And_Checked_For_Duplicates()
        Db.Exec("DELETE FROM `falcon`.`un_regulador` WHERE `id` IN (9401, 9402)")
        Db.Exec("DELETE FROM `falcon`.`un_consumidor` WHERE `id` = 9401")
        Db.Exec("DELETE FROM `falcon`.`ponto_notavel` WHERE `id` = 9401")
        ' Each table gets row 9401 with coordinates no other row shares, so a match can only come
        ' from these rows.
        Db.Exec("INSERT INTO `falcon`.`un_regulador` (`id`, `f_nox`, `f_noy`, `c_nox`, `c_noy`) VALUES (9401, 701.5, 702.5, 703.5, 704.5)")
        Db.Exec("INSERT INTO `falcon`.`un_consumidor` (`id`, `f_nox`, `f_noy`, `id_logradouro`) VALUES (9401, 801.25, 802.75, 94011)")
        Db.Exec("INSERT INTO `falcon`.`ponto_notavel` (`id`, `r_nox`, `r_noy`) VALUES (9401, 901.5, 902.5)")

        ' True means another record already holds these coordinates: id 0 and id 9402 both find
        ' 9401. For 9401 itself, its own row is left out, giving False.
        Assert.True(Mod_Query.Valid_NoX_NoY_Exists_Unit_Regulator(0, 701.5, 702.5, 703.5, 704.5))
        Assert.True(Mod_Query.Valid_NoX_NoY_Exists_Unit_Regulator(9402, 701.5, 702.5, 703.5, 704.5))
        Assert.False(Mod_Query.Valid_NoX_NoY_Exists_Unit_Regulator(9401, 701.5, 702.5, 703.5, 704.5))
        Assert.True(Mod_Query.Valid_NoX_NoY_Exists_Notable_Point(0, 901.5, 902.5))
        Assert.False(Mod_Query.Valid_NoX_NoY_Exists_Notable_Point(9401, 901.5, 902.5))
        ' The Y value 1 differs from the stored 802.75, so no consumer matches.
        Assert.False(Mod_Query.Valid_NoX_NoY_Exists_Unit_Consumer(0, 801.25, 1))

        ' The coordinates come back as {x, y} from the r_ columns of the notable point.
        Assert.Equal(New Double() {901.5, 902.5}, Mod_Query.Get_NoX_NoY_Notable_Point(9401))
        ' Consumer coordinates are found by id_logradouro 94011, not by the unit id.
        Assert.Equal(New Double() {801.25, 802.75}, Mod_Query.Get_NoX_NoY_Andress_Un_Consumidor(94011))
        ' An id with no row gives {0, 0}, not Nothing.
        Assert.Equal(New Double() {0, 0}, Mod_Query.Get_NoX_NoY_Notable_Point(-5))

        ' The column names given for a table are the ones that hold its coordinates.
        Dim Columns As String() = Clas_Objetos.Get_NoX_NoY_Table_Name("un_consumidor", "f")
        ' The second name is the Y column for prefix f; reading it for unit 9401 gives the 802.75
        ' inserted above.
        Assert.Equal(802.75, CDbl(Mod_Hand.Get_Value_Field_Table(Columns(1), "un_consumidor", "`id` = 9401", 0, "falcon")))
        ' The table name and the prefix are matched without regard to case, and the names come
        ' back in lower case.
        Assert.Equal(New String() {"r_nox", "r_noy"}, Clas_Objetos.Get_NoX_NoY_Table_Name("Ponto_Notavel", "R"))
        ' For segmento_baixa_tensao the prefix d still gives the s_ columns.
        Assert.Equal(New String() {"s_nox", "s_noy"}, Clas_Objetos.Get_NoX_NoY_Table_Name("segmento_baixa_tensao", "d"))
        Assert.Equal(New String() {"d_nox", "d_noy"}, Clas_Objetos.Get_NoX_NoY_Table_Name("un_regulador", "d"))
        ' segmento_media_tensao with prefix t has no column pair, so Nothing is returned.
        Assert.Null(Clas_Objetos.Get_NoX_NoY_Table_Name("segmento_media_tensao", "t"))

        ' The layer numbers are read, edited and assigned back to Clas_Objetos.Layer_Index before
        ' the table lookups read them.
        Dim Index As Clas_Objetos.Type_Layer_Number = Clas_Objetos.Layer_Index
        Index.Layer_Un_Compensador = 7
        Index.Layer_Un_Regulador = 8
        Clas_Objetos.Layer_Index = Index
        Clas_Objetos.Set_Layer_Index_Table_Name(Clas_Objetos.CO_Table_Un_Compensador_Reativo)
        ' The compensator table constant maps to the compensator layer, 7.
        Assert.Equal(7, Clas_Objetos.Captura_Camada)
        ' UN_REGULADOR maps to the regulator layer, 8, whatever its case.
        Clas_Objetos.Set_Layer_Index_Table_Name("UN_REGULADOR")
        Assert.Equal(8, Clas_Objetos.Captura_Camada)
        ' A table with no layer leaves Captura_Camada at the 8 set just before.
        Clas_Objetos.Set_Layer_Index_Table_Name("tabela_sem_camada")
        Assert.Equal(8, Clas_Objetos.Captura_Camada)
    End Sub

    <Fact>
    Public Sub Symbol_Files_Of_Units_Are_Written_From_Their_Own_Settings()
        ' Settings of unit type 95 and units with id 9501 are cleared in every table used, so each
        ' insert below starts on a clean key.
        Db.Exec("DELETE FROM `falcon`.`cnf_user_obj_ure` WHERE `id_tipo_unidade` = 95")
        Db.Exec("DELETE FROM `falcon`.`cnf_user_obj_usc` WHERE `id_tipo_unidade` = 95")
        Db.Exec("DELETE FROM `falcon`.`cnf_user_obj_ucr` WHERE `id_tipo_unidade` = 95")
        Db.Exec("DELETE FROM `falcon`.`cnf_user_obj_utr` WHERE `id_tipo_unidade_transformador` = 95")
        For Each T As String In {"un_regulador", "un_seccionador", "un_compensador_reativo", "un_transformador"}
            Db.Exec("DELETE FROM `falcon`.`" & T & "` WHERE `id` = 9501")
        Next
        Db.Exec("DELETE FROM `falcon`.`eq_transformador` WHERE `id_un_transformador` = 9501")
        Db.Exec("INSERT INTO `falcon`.`cnf_user_obj_ure` (`id_tipo_unidade`, `arq_simb_atv`) VALUES (95, 'Regulador 95.svg')")
        Db.Exec("INSERT INTO `falcon`.`cnf_user_obj_usc` (`id_tipo_unidade`, `arq_simb_atv`) VALUES (95, 'Chave 95.svg')")
        ' The compensator setting is keyed by compensator type 3 as well as by unit type 95, and
        ' unit 9501 carries both.
        Db.Exec("INSERT INTO `falcon`.`cnf_user_obj_ucr` (`id_tipo_compensador_reativo`, `id_tipo_unidade`, `arq_simb_atv`) VALUES (3, 95, 'Banco 3.svg')")
        ' The transformer setting is keyed by unit type, post type, cia and equipamento. The unit
        ' row carries the first three, and an eq_transformador row refers to it. The doubled quote
        ' stores a file name that contains an apostrophe.
        Db.Exec("INSERT INTO `falcon`.`cnf_user_obj_utr` (`id_tipo_unidade_transformador`, `id_tipo_posto_transformacao`, `cia`, `equipamento`, `arq_simb_atv`) VALUES (95, 2, 1, 1, 'Trafo d''Ávila.svg')")
        Db.Exec("INSERT INTO `falcon`.`un_regulador` (`id`, `id_tipo_unidade`) VALUES (9501, 95)")
        Db.Exec("INSERT INTO `falcon`.`un_seccionador` (`id`, `id_tipo_unidade`) VALUES (9501, 95)")
        Db.Exec("INSERT INTO `falcon`.`un_compensador_reativo` (`id`, `id_tipo_compensador_reativo`, `id_tipo_unidade`) VALUES (9501, 3, 95)")
        Db.Exec("INSERT INTO `falcon`.`un_transformador` (`id`, `id_tipo_unidade_transformador`, `id_tipo_posto_transformacao`, `cia`) VALUES (9501, 95, 2, 1)")
        Db.Exec("INSERT INTO `falcon`.`eq_transformador` (`id_un_transformador`) VALUES (9501)")

        ' Each update returns True after finding the setting that matches its unit.
        Assert.True(Mod_Query.Upd_Simbology_File_Regulator(9501))
        Assert.True(Mod_Query.Upd_Simbology_File_Disconnector(9501))
        Assert.True(Mod_Query.Upd_Simbology_File_Compensator_Reactive(9501))
        Assert.True(Mod_Query.Upd_Simbology_File_Transformer(9501))

        ' Each check also requires ctrl_upd to be 0 on the updated unit.
        Assert.Equal("Regulador 95.svg", Db.Scalar("SELECT `arquivo_simbologia` FROM `falcon`.`un_regulador` WHERE `id` = 9501 AND `ctrl_upd` = 0"))
        Assert.Equal("Chave 95.svg", Db.Scalar("SELECT `arquivo_simbologia` FROM `falcon`.`un_seccionador` WHERE `id` = 9501 AND `ctrl_upd` = 0"))
        Assert.Equal("Banco 3.svg", Db.Scalar("SELECT `arquivo_simbologia` FROM `falcon`.`un_compensador_reativo` WHERE `id` = 9501 AND `ctrl_upd` = 0"))
        ' The apostrophe in the file name comes back unchanged.
        Assert.Equal("Trafo d'Ávila.svg", Db.Scalar("SELECT `arquivo_simbologia` FROM `falcon`.`un_transformador` WHERE `id` = 9501 AND `ctrl_upd` = 0"))
    End Sub

    ' The symbol used when no setting matches
    <Fact>
    Public Sub Symbol_File_Without_A_Setting_Is_The_Default_Of_Its_Kind()
        ' Negative ids match no setting, so each kind gives its own default file name.
        Assert.Equal("Chave_Faca_1° Quadrante.svg", Mod_Query.Get_Simbology_File_Disconnector(-95))
        Assert.Equal("Concreto Circular.svg", Mod_Query.Get_Simbology_File_Notable_Point(-1, 0, 0, "arq_simb_dst"))
        Assert.Equal("IT_Poste_com_eq_sem_cia.svg", Mod_Query.Get_Simbology_File_Transformer(-95, -95, 0, False))
    End Sub

End Class
