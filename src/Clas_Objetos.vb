' Keeps process-wide state for capturing a point on the map, and provides shared helpers for the
' forms that use it. The helpers convert colors and styles between text, System.Drawing and
' TatukGIS, fill combo boxes, style the map viewer from the user's settings, and map table names
' to layer indexes and node columns. Most of the class builds SQL WHERE fragments over a table
' aliased `pri`. User_Table must be assigned before Initialize_TatukGis_ViewerWnd,
' Criterion_Group_Unity before the group criteria, and CO_Criterion_Date_Implemented_System before
' the implemented-system date filters. MethodRevertAll clears the capture state once a capture has
' ended.
Imports TatukGIS.NDK
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main

Partial Public Class Clas_Objetos

#Region "Declaracção de Variavel Global"
    '1 - Variavel para o Nº_X da layer - Esta variavel é incrementada no disparo da captura do mouse 
    Private Shared Captura_No_X As Double = 0
    '2 - Variavel para o Nº_Y da layer  - Esta variavel é incrementada no disparo da captura do mouse
    Private Shared Captura_No_Y As Double = 0
    '3 - Esta variavel monitora a camada dos formularios acionados pela captura no mapa. - Esta variavel é incrementada no momento de acionamento da captura
    Private Shared Captura_Form As Windows.Forms.Form = Nothing
    '4 - Esta variavel determina se o botão que acionou o formulario 
    Private Shared Captura_Button As Windows.Forms.Button = Nothing
    '5 - monitora o fomrulario q esta aberto 
    Private Shared Captura_Camada_Form As Integer = Nothing
    ''' <summary>
    ''' Id of the notable point tied to the current capture; MethodRevertAll sets it back to 0.
    ''' </summary>
    Private Shared _Captura_Id_Notable_Point As Long = 0
    ''' <summary>
    ''' Free text naming the method that started the capture; MethodRevertAll empties it.
    ''' </summary>
    Private Shared _Call_Method As String = String.Empty
    Private Shared _Id_Tipo_Classe_Iluminacao_Publica As Long = 0
    Private Shared _Id_Tipo_Classe_Sub_Iluminacao_Publica As Long = 0
    Private Shared _Id_Tipo_Grupo_Tarifario_Iluminacao_Publica As Long = 0
    Private Shared _Id_Proprietario_Iluminacao_Publica As Long = 0
    ''' <summary>
    ''' Nothing for a Date is Date.MinValue, so the implemented-system date filters compare against
    ''' that value until the date is assigned.
    ''' </summary>
    Private Shared _Dt_Implemented_System As Date = Nothing

    ''' <summary>
    ''' Shared layer lists and the layer index record; Set_Layer_Index_Table_Name reads its members
    ''' to choose Captura_Camada.
    ''' </summary>
    Public Shared Layer As New List(Of Clas_Layer)
    Public Shared Layer_Index As Type_Layer_Number
    Public Shared Layer_Dsh As New List(Of Clas_Layer_Dsh)
    Public Shared Layer_Rules As New List(Of Clas_Layer_Rules)
    Public Shared Layer_Rules_Det As New List(Of Clas_Layer_Rules_Det)

    '6 - Essa variavel traz o grupo da empresa
    Public Shared Criterion_Group_Unity As Tipo_Unidade_Grupo
    ''7 Essa variavel traz a tabela do associado com sua empresa
    Public Shared Integration_Config_Other_Database As Table_Other_Database
    ''' <summary>
    ''' User display settings; Initialize_TatukGis_ViewerWnd reads every viewer, north-arrow and
    ''' scale value from here, so it must be loaded first.
    ''' </summary>
    Public Shared User_Table As Cnf_user_dsh

#End Region

#Region "declaracao de grupo ou enum's"
    ''' <summary>
    ''' Fixed Portuguese labels for the three geometry kinds: polygon, point and line.
    ''' </summary>
    Public Shared ReadOnly Property Geo_Polygon() As String
        Get
            Return "Polígono"
        End Get
    End Property
    Public Shared ReadOnly Property Geo_Point() As String
        Get
            Return "Ponto"
        End Get
    End Property
    Public Shared ReadOnly Property Geo_Line() As String
        Get
            Return "Linha"
        End Get
    End Property
#End Region

#Region "Grupo de Simbologia"
    ''' <summary>
    ''' Keys for the active, deactivated and project symbology files.
    ''' </summary>
    Public Shared ReadOnly Property Type_Simbology_Active() As String
        Get
            Return "arq_simb_atv"
        End Get
    End Property
    Public Shared ReadOnly Property Type_Simbology_Deactive() As String
        Get
            Return "arq_simb_dst"
        End Get
    End Property
    Public Shared ReadOnly Property Type_Simbology_Project() As String
        Get
            Return "arq_simb_prj"
        End Get
    End Property
    ''' <summary>
    ''' Maps a notable-point situation to a symbology key: installed gives active, retired and
    ''' deactivated both give deactivated, and any other id, including 0, falls to project.
    ''' </summary>
    Public Shared ReadOnly Property Get_Type_Simbology_Notable_Point(ByVal Id_Situacao As Long) As String
        Get
            Select Case Id_Situacao
                Case Mod_Business_Rules.Id_Notable_Point_Situation_Installed
                    Return Type_Simbology_Active
                Case Mod_Business_Rules.Id_Notable_Point_Situation_Retired
                    Return Type_Simbology_Deactive
                Case Mod_Business_Rules.Id_Notable_Point_Situation_Deactive
                    Return Type_Simbology_Deactive
                Case Else
                    Return Type_Simbology_Project
            End Select
        End Get
    End Property
#End Region

#Region "Declaraçao de nome a tabela"
    ''' <summary>
    ''' Thin accessors over the shared capture fields, so every form in the process sees and changes
    ''' the same single capture.
    ''' </summary>
    Public Shared Property Captura_Id_Notable_Point() As Long
        Get
            Return _Captura_Id_Notable_Point
        End Get
        Set(ByVal value As Long)
            _Captura_Id_Notable_Point = value
        End Set
    End Property
    ''' <summary>
    ''' Layer index of the captured table; MethodRevertAll sets it to -1, which
    ''' Set_Layer_Index_Table_Name never assigns.
    ''' </summary>
    Public Shared Property Captura_Camada() As Integer
        Get
            Return Captura_Camada_Form
        End Get
        Set(ByVal value As Integer)
            Captura_Camada_Form = value
        End Set
    End Property
    Public Shared Property Captura_NoX() As Double
        Get
            Return Captura_No_X
        End Get
        Set(ByVal value As Double)
            Captura_No_X = value
        End Set
    End Property
    Public Shared Property Captura_NoY() As Double
        Get
            Return Captura_No_Y
        End Get
        Set(ByVal value As Double)
            Captura_No_Y = value
        End Set
    End Property
    Public Shared Property Captura_Form_Owner() As Windows.Forms.Form
        Get
            Return Captura_Form
        End Get
        Set(ByVal value As Windows.Forms.Form)
            Captura_Form = value
        End Set
    End Property
    Public Shared Property Captura_Button_Owner() As Windows.Forms.Button
        Get
            Return Captura_Button
        End Get
        Set(ByVal value As Windows.Forms.Button)
            Captura_Button = value
        End Set
    End Property
    Public Shared Property Call_Method() As String
        Get
            Return _Call_Method
        End Get
        Set(ByVal Value As String)
            _Call_Method = Value
        End Set
    End Property
#End Region

#Region "funçoes de Convers"

    ''' <summary>
    ''' Names that Drawing.Color knows, such as "Red", are used directly. Any other text is taken as
    ''' hex digits, given the &amp;H prefix and upper-cased for ColorTranslator.FromHtml to parse.
    ''' </summary>
    Public Shared Function Get_DrawingColor(ByVal Color_Value As String) As Drawing.Color
        If Drawing.Color.FromName(Color_Value).IsKnownColor Then
            Return Drawing.Color.FromName(Color_Value)
        Else
            Return Drawing.ColorTranslator.FromHtml("&H" & Color_Value.ToUpper)
        End If

    End Function
    ''' <summary>
    ''' Splits a packed ARGB value through TatukGIS, then rebuilds it as a Drawing.Color with the
    ''' same four channels.
    ''' </summary>
    Public Shared Function Get_TgisColor_Argb_To_DrawingColor(ByVal Color_Value As UInt32) As Drawing.Color
        Dim Cor As New TatukGIS.NDK.TGIS_Color

        Cor = Get_TgisColor(Color_Value)

        Return Drawing.Color.FromArgb(Cor.A, Cor.R, Cor.G, Cor.B)
    End Function
    Public Shared Function Get_DrawingColor_To_TgisColor(ByVal Color_Value As Drawing.Color) As TGIS_Color
        Return TGIS_Color.FromARGB(Color_Value.A, Color_Value.R, Color_Value.G, Color_Value.B)
    End Function
    Public Shared Function Get_TgisColor(ByVal Color_Value As UInt32) As TGIS_Color
        Return TGIS_Color.FromARGB(Color_Value)
    End Function
    ''' <summary>
    ''' Turns a color name or hex text into a TatukGIS packed ARGB value, going through
    ''' Get_DrawingColor first.
    ''' </summary>
    Public Shared Function Get_Argb_DrawingColor_To_TgisColor(ByVal Color_Name As String) As UInt32
        Return Get_DrawingColor_To_TgisColor(Get_DrawingColor(Color_Name)).ToARGB
    End Function
    ''' <summary>
    ''' A color built by FromArgb is never a known color, so its Name is the hex ARGB text.
    ''' Get_DrawingColor then reads that text back, and the returned string is in a form
    ''' Get_DrawingColor accepts.
    ''' </summary>
    Public Shared Function Get_Name_Color_TgisColor_To_DrawingColor(ByVal Color_Argb As UInteger) As String
        Return Get_DrawingColor(Get_TgisColor_Argb_To_DrawingColor(Color_Argb).Name).Name
    End Function

    Public Shared Function Get_TgisPenStyle(ByVal PenStyle_Value As String) As TGIS_PenStyle
        Return TGIS_Utils.ParamPen(PenStyle_Value, 0)
    End Function
    Public Shared Function Get_TgisPenStyle_Name(ByVal PenStyle_Value As TGIS_PenStyle) As String
        Return TGIS_Utils.ConstructParamPen(PenStyle_Value)
    End Function
    Public Shared Function Get_TgisBrushStyle(ByVal BrushStyle_Value As String) As TGIS_BrushStyle
        Return TGIS_Utils.ParamPattern(BrushStyle_Value, 0)
    End Function
    Public Shared Function Get_TgisBrushStyle_Name(ByVal BrushStyle_Value As TGIS_BrushStyle) As String
        Return TGIS_Utils.ConstructParamPattern(BrushStyle_Value)
    End Function
    Public Shared Function Get_TgisLabelPosition(ByVal LabelPosition_Value As String) As TGIS_LabelPosition
        Return TGIS_Utils.ParamPosition(LabelPosition_Value, 1)
    End Function
    Public Shared Function Get_TgisLabelPosition_Name(ByVal LabelPosition_Value As TGIS_LabelPosition) As String
        Return TGIS_Utils.ConstructParamPosition(LabelPosition_Value)
    End Function

    Public Shared Function Get_TgisLabelAlignment(ByVal LabelAlignment_Value As String) As TGIS_LabelAlignment
        Return TGIS_Utils.ParamAlignment(LabelAlignment_Value, 4)
    End Function
    Public Shared Function Get_TgisLabelAlignment_Name(ByVal LabelAlignment_Value As TGIS_LabelAlignment) As String
        Return TGIS_Utils.ConstructParamAlignment(LabelAlignment_Value)
    End Function

    ''' <summary>
    ''' Prepares a value for a single-quoted MySQL literal: backslashes are doubled and single
    ''' quotes become two quotes, so O'Hara\ becomes O''Hara\\. Nothing comes back as Nothing.
    ''' </summary>
    Private Shared Function Set_Escape_MySql_Text(ByVal Value As String) As String
        If Value Is Nothing Then Return Value
        Return Value.Replace("\", "\\").Replace("'", "''")
    End Function

#End Region

#Region "Carrega Objetos"
    ''' <summary>
    ''' Clears first so that repeated calls do not duplicate entries, then lists the enum member
    ''' names. The selected text must be parsed back into the enum. DropDownList stops the user from
    ''' typing values that are not in the list.
    ''' </summary>
    Public Shared Sub Load_Tgis_PenStyle_In_ComboBox(ByRef ComboBox_Owner As Windows.Forms.ComboBox)
        With ComboBox_Owner
            .Items.Clear()
            .DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
            .DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
            .FormattingEnabled = True
            .Update()
            .Items.AddRange([Enum].GetNames(GetType(TGIS_PenStyle)))
            .Update()
        End With
    End Sub
    Public Shared Sub Load_Tgis_BrushStyle_In_ComboBox(ByRef ComboBox_Owner As Windows.Forms.ComboBox)
        With ComboBox_Owner
            .Items.Clear()
            .DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
            .DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
            .FormattingEnabled = True
            .Update()
            .Items.AddRange([Enum].GetNames(GetType(TGIS_BrushStyle)))
            .Update()
        End With
    End Sub
    Public Shared Sub Load_Tgis_LabelPosition_In_ComboBox(ByRef ComboBox_Owner As Windows.Forms.ComboBox)
        With ComboBox_Owner
            .Items.Clear()
            .DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
            .DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
            .FormattingEnabled = True
            .Update()
            .Items.AddRange([Enum].GetNames(GetType(TGIS_LabelPosition)))
            .Update()
        End With
    End Sub
    Public Shared Sub Load_Tgis_LabelAlignment_In_ComboBox(ByRef ComboBox_Owner As Windows.Forms.ComboBox)
        With ComboBox_Owner
            .Items.Clear()
            .DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
            .DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
            .FormattingEnabled = True
            .Update()
            .Items.AddRange([Enum].GetNames(GetType(TGIS_LabelAlignment)))
            .Update()
        End With
    End Sub
    ''' <summary>
    ''' Lists every font family installed on the machine by name; IntegralHeight off keeps the
    ''' drop-down from snapping its height to whole items.
    ''' </summary>
    Public Shared Sub Load_FontFamily_In_ComboBox(ByRef ComboBox_Owner As Windows.Forms.ComboBox)

        With ComboBox_Owner
            .Items.Clear()
            .DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
            .DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
            .FormattingEnabled = True
            .IntegralHeight = False
            .Update()
            For Each Ff As Drawing.FontFamily In Drawing.FontFamily.Families
                .Items.Add(Ff.Name)
            Next
            .Update()
        End With
    End Sub
    ''' <summary>
    ''' The column names come back as one comma-separated string. They are split without trimming,
    ''' and an empty result still gives a single empty item, because Split of "" returns one empty
    ''' element.
    ''' </summary>
    Public Shared Sub Load_Tables_Fields_In_ComboBox(ByRef ComboBox_Owner As Windows.Forms.ComboBox, ByVal Table_Name As String)
        Dim List_Field() As String

        List_Field = Split(Mod_Structure_Table.Get_Columns_Name(Table_Name, ""), ",")
        With ComboBox_Owner

            .Items.Clear()
            .DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
            .DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
            .FormattingEnabled = True
            .IntegralHeight = False
            .Update()
            .Items.AddRange(List_Field)
            .Update()
        End With
    End Sub
#End Region
#Region "Declaracao Plotagem : Configuarçoes iniciais"
    ''' <summary>
    ''' Applies the user's saved appearance to the map viewer, the north arrow and the scale
    ''' control. Colors are looked up by name, except the selection color, which also accepts hex.
    ''' Flags stored as integers become True only when they equal 1.
    ''' </summary>
    Public Shared Sub Initialize_TatukGis_ViewerWnd(ByRef Tgvw_Plotagem As WinForms.TGIS_ViewerWnd, ByRef Tgna_Rose As WinForms.TGIS_ControlNorthArrow, ByRef Tgsc_Escala As WinForms.TGIS_ControlScale)

        'Propriedades do Plotar mapa
        With Tgvw_Plotagem
            .BackColor = Drawing.Color.FromName(User_Table.Vd_backcolor)
            .Font = Mod_Hand.Get_Font(User_Table.Vd_Font_Name, 9, 0, 0, 0, 0)
            .SelectionColor = Get_DrawingColor(User_Table.Vd_selectioncolor)
            .SelectionOutlineOnly = User_Table.Vd_selectionoutlineonly = 1
            .SelectionTransparency = User_Table.Vd_seleciontransparency
            .SelectionWidth = User_Table.Vd_selectionwidth
        End With
        'propriedades rosa dos ventos
        With Tgna_Rose
            .BackColor = Drawing.Color.FromName(User_Table.Na_backcolor)
            .Color1 = Drawing.Color.FromName(User_Table.Na_rose_backcolor)
            .Color2 = Drawing.Color.FromName(User_Table.Na_rose_bordercolor)
            .Font = Mod_Hand.Get_Font(User_Table.Na_font_name, User_Table.Na_font_size, User_Table.Na_font_bold, User_Table.Na_font_italic, User_Table.Na_font_underline, User_Table.Na_font_strikeout)
            .ForeColor = Drawing.Color.FromName(User_Table.Na_forecolor)
            .Style = User_Table.Na_style
            .Transparent = User_Table.Na_transparent = 1
        End With
        'Propriedades da Escala
        With Tgsc_Escala
            .BackColor = Drawing.Color.FromName(User_Table.Sc_backcolor)
            .DividerColor1 = Drawing.Color.FromName(User_Table.Sc_dividercolor1)
            .DividerColor2 = Drawing.Color.FromName(User_Table.Sc_dividercolor2)
            .Font = Mod_Hand.Get_Font(User_Table.Sc_font_name, User_Table.Sc_font_size, User_Table.Sc_font_bold, User_Table.Sc_font_italic, User_Table.Sc_font_underline, User_Table.Sc_font_strikeout)
            .ForeColor = Drawing.Color.FromName(User_Table.Sc_forecolor)
            .Transparent = User_Table.Sc_transparent = 1
        End With
        ' Forces a full redraw so that the new colors and fonts show at once.
        Tgvw_Plotagem.InvalidateWholeMap()
    End Sub
#End Region

#Region "Declaracao Index"
    ''' <summary>
    ''' The lower-cased table name is compared with lower-case literals, so the first case matches
    ''' only if CO_Table_Un_Consumidor is lower case. An unknown name leaves Captura_Camada
    ''' unchanged.
    ''' </summary>
    Public Shared Sub Set_Layer_Index_Table_Name(ByVal Table_Name As String)
        Select Case Table_Name.ToLower
            Case CO_Table_Un_Consumidor
                Captura_Camada = Layer_Index.Layer_Un_Consumidor
            Case "ponto_iluminacao"
                Captura_Camada = Layer_Index.Layer_Ponto_Iluminacao
            Case "ponto_notavel"
                Captura_Camada = Layer_Index.Layer_Ponto_Notavel
            Case "segmento_baixa_tensao"
                Captura_Camada = Layer_Index.Layer_Segmento_Baixa_Tensao
            Case "segmento_media_tensao"
                Captura_Camada = Layer_Index.Layer_Segmento_Media_Tensao
            Case "un_compensador_reativo"
                Captura_Camada = Layer_Index.Layer_Un_Compensador
            Case "un_regulador"
                Captura_Camada = Layer_Index.Layer_Un_Regulador
            Case "un_seccionador"
                Captura_Camada = Layer_Index.Layer_Un_Seccionador
            Case "un_transformador"
                Captura_Camada = Layer_Index.Layer_Un_Transformador
        End Select
    End Sub
    ''' <summary>
    ''' Returns the X and Y node column names for a table and node type. Type "r" gives r_ only for
    ''' ponto_notavel. Type "d" gives s_ for the two segment tables and d_ otherwise. Type "t" gives
    ''' Nothing for segments, so callers must check for it. Any other type keeps f_nox/f_noy.
    ''' </summary>
    Public Shared Function Get_NoX_NoY_Table_Name(ByVal Table_Name As String, ByVal Type_No As String) As String()
        Dim Mtx_NoX_NoY As String() = {"f_nox", "f_noy"}

        Select Case Type_No.ToLower
            Case "r"
                If Table_Name.ToLower = "ponto_notavel" Then
                    Mtx_NoX_NoY = {"r_nox", "r_noy"}
                Else
                    Mtx_NoX_NoY = {"f_nox", "f_noy"}
                End If

            Case "d"
                If Table_Name.ToLower = "segmento_baixa_tensao" Or Table_Name.ToLower = "segmento_media_tensao" Then
                    Mtx_NoX_NoY = {"s_nox", "s_noy"}
                Else
                    Mtx_NoX_NoY = {"d_nox", "d_noy"}
                End If
            Case "t"
                If Table_Name.ToLower = "segmento_baixa_tensao" Or Table_Name.ToLower = "segmento_media_tensao" Then
                    Mtx_NoX_NoY = Nothing
                Else
                    Mtx_NoX_NoY = {"t_nox", "t_noy"}
                End If
        End Select

        Return Mtx_NoX_NoY
    End Function
#End Region

#Region "Reutilizrar coordenadas"
    ''' <summary>
    ''' Ends a capture by clearing the button, layer, method name, coordinates and notable point;
    ''' Captura_Form_Owner is left as it was.
    ''' </summary>
    Public Shared Sub MethodRevertAll()
        Captura_Button_Owner = Nothing
        Captura_Camada = -1
        Call_Method = String.Empty
        Captura_NoX = 0
        Captura_NoY = 0
        Captura_Id_Notable_Point = Nothing
    End Sub
    ''' <summary>
    ''' New lines become commas. The text is split, blank entries are skipped, and each entry is
    ''' escaped and quoted without trimming. For example "12" newline "34,,56" gives `pri`.`zlc`
    ''' IN('12','34','56'). If every entry is blank, the parentheses are empty.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Zlcs(ByVal Value_Text As String)
        Get
            Dim Mtx_Zlc() As String = Strings.Split(Value_Text.Replace(vbNewLine, ","), ",")
            Dim Zlc_List As String = String.Empty

            For Ind = Mtx_Zlc.GetLowerBound(0) To Mtx_Zlc.GetUpperBound(0)
                If Mtx_Zlc(Ind).Trim.Length > 0 Then Zlc_List &= IIf(Zlc_List.Trim.Length > 0, ",", "") & "'" & Set_Escape_MySql_Text(Mtx_Zlc(Ind)) & "'"
            Next

            Return "`pri`.`zlc` IN(" & Zlc_List & ")"
        End Get
    End Property
    ''' <summary>
    ''' Backticks are stripped from the column constant before it is wrapped in `pri`., so the
    ''' quoting cannot be closed early; the id is numeric and is appended unquoted.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Situation_Un_Consumidor(ByVal Id_Situation As Long)
        Get
            Return "`pri`.`" & CO_Column_Id_Situacao_Un_Consumidor.Replace("`", "") & "` = " & Id_Situation
        End Get
    End Property
    ''' <summary>
    ''' BETWEEN is inclusive at both ends, and the picker values are formatted by Set_Date_MySql
    ''' with False.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Date_Connection(ByVal Dtp_Start As Windows.Forms.DateTimePicker, ByVal Dtp_Finish As Windows.Forms.DateTimePicker) As String
        Get
            Return "(`pri`.`dt_conexao` BETWEEN '" & Set_Date_MySql(Dtp_Start.Value, False) & "' AND '" & Set_Date_MySql(Dtp_Finish.Value, False) & "') "
        End Get
    End Property
    ''' <summary>
    ''' Keeps only rows connected on or after the implemented-system date, using just its date part.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Filter_Date_Implemented_System As String
        Get
            Return "`pri`.`dt_conexao` >= '" & Set_Date_MySql(CO_Criterion_Date_Implemented_System.Date, False) & "'"
        End Get
    End Property
    Public Shared Property CO_Criterion_Date_Implemented_System() As Date
        Get
            Return _Dt_Implemented_System
        End Get
        Set(ByVal value As Date)
            _Dt_Implemented_System = value
        End Set
    End Property
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Date_New_Connection(ByVal Dtp_Start As Windows.Forms.DateTimePicker, ByVal Dtp_Finish As Windows.Forms.DateTimePicker) As String
        Get
            Return "(`pri`.`dt_ligacao` BETWEEN '" & Set_Date_MySql(Dtp_Start.Value, False) & "' AND '" & Set_Date_MySql(Dtp_Finish.Value, False) & "') "
        End Get
    End Property
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Filter_Date_New_Connection_Implemented_System() As String
        Get
            Return "`pri`.`dt_ligacao` >= '" & Set_Date_MySql(CO_Criterion_Date_Implemented_System.Date, False) & "'"
        End Get
    End Property
    ''' <summary>
    ''' The id_falcon = 0 and id_falcon &gt; 0 criteria split pending clients into new ones and ones
    ''' already linked.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_News As String
        Get
            Return "`pri`.`id_falcon` = 0"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Exists As String
        Get
            Return "`pri`.`id_falcon` > 0"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Verify As String
        Get
            Return "`pri`.`verifica` = 0"
        End Get
    End Property
    ''' <summary>
    ''' Matches clients that have a meter whose linked consumer unit, read from the view in the
    ''' database named by Integracao.BD_Falcon, shows a different meter id.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Eq_Meterege As String
        Get
            Return "`pri`.`id_eq_medidor` > 0 AND EXISTS(SELECT * FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_View_Un_Consumidor.Replace("`", "") & "` `uc` WHERE `uc`.`id` = `pri`.`id_falcon`   AND `uc`.`id_eq_medidor` <> `pri`.`id_eq_medidor`)"
        End Get
    End Property
    ''' <summary>
    ''' Covers whole days: the start is pinned to 00:00:00 and the end to 23:59:59, both rebuilt
    ''' with CDate from text and formatted with True.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Dt_Moviment(ByVal Dtp_Start As Windows.Forms.DateTimePicker, ByVal Dtp_Finish As Windows.Forms.DateTimePicker) As String
        Get
            Return "(`pri`.`dt_movimento` BETWEEN '" & Set_Date_MySql(CDate(Dtp_Start.Value.Date & " 00:00:00"), True) & "' AND '" & Set_Date_MySql(CDate(Dtp_Finish.Value.Date & " 23:59:59"), True) & "') "
        End Get
    End Property
    ''' <summary>
    ''' The text is trimmed and escaped, but % and _ in it are not escaped and still act as LIKE
    ''' wildcards.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Filter_Number_Eq_Meterage(ByVal Number_Eq_Medidor As String) As String
        Get
            Return "(`pri`.`sg_eq_medidor` LIKE '%" & Set_Escape_MySql_Text(Number_Eq_Medidor.Trim) & "%') "
        End Get
    End Property
    ''' <summary>
    ''' A hit in either the new or the old meter number counts.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Eq_Meterage_Filter_Number(ByVal Number_Eq_Medidor As String) As String
        Get
            Return "(`pri`.`sg_eq_medidor_new` LIKE '%" & Set_Escape_MySql_Text(Number_Eq_Medidor.Trim) & "%' OR `pri`.`sg_eq_medidor_old` LIKE '%" & Set_Escape_MySql_Text(Number_Eq_Medidor.Trim) & "%') "
        End Get
    End Property
    ''' <summary>
    ''' Joins only the non-blank fields with AND, with no `pri` prefix. Zona "1", Livro "" and Conta
    ''' "7" give `zona` = '1' AND `conta` = '7'. When all three are blank the result is an empty
    ''' string. Values are escaped but not trimmed.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_ZLC(ByVal Zona As String, ByVal Livro As String, ByVal Conta As String) As String
        Get
            Return IIf(Zona.Trim.Length > 0, "`zona` = '" & Set_Escape_MySql_Text(Zona) & "'", "") & IIf(Zona.Trim.Length > 0 And Livro.Trim.Length + Conta.Trim.Length > 0, " AND ", "") & _
                   IIf(Livro.Trim.Length > 0, "`livro` = '" & Set_Escape_MySql_Text(Livro) & "'", "") & IIf(Livro.Trim.Length > 0 And Conta.Trim.Length > 0, " AND ", "") & _
                   IIf(Conta.Trim.Length > 0, "`conta` = '" & Set_Escape_MySql_Text(Conta) & "'", "")
        End Get
    End Property
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Description(ByVal Description As String) As String
        Get
            ' Escapes through Set_String_MySql with True rather than Set_Escape_MySql_Text.
            Return "`descricao` LIKE '%" & Set_String_MySql(Description, True) & "%'"
        End Get
    End Property
    Public Shared ReadOnly Property CO_Criterion_Clients_Pending_Approved As String
        Get
            Return "`pri`.`os_status_sub` = 'Aprovada'"
        End Get
    End Property

    ''' <summary>
    ''' Delegates to Mod_Query.Search, always passing True as the final argument, and returns its
    ''' integer result unchanged.
    ''' </summary>
    Public Shared Function Set_Fields_Controls_Clients_Pending_To_Un_Consumidor(ByRef Form_Owner As Windows.Forms.Form, ByRef Ctrl_Fields() As Windows.Forms.Control, ByVal Table_name As String, ByVal Id As Double, Optional ByVal Criterion_Owner As String = "", Optional ByVal Navigate_Type As String = "Geral", Optional ByVal Schema_Name As String = "") As Integer

        Return Mod_Query.Search(Form_Owner, Ctrl_Fields, Table_name, Id, Criterion_Owner, Navigate_Type, Schema_Name, True)

    End Function


#End Region

#Region "Declaraçao Ponto Notáveis"
    ''' <summary>
    ''' Keeps rows with the given characteristic whose structure id also appears in the structures
    ''' table for the given notable point.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Notable_Point_Structure_Material_Character(ByVal Id_Character As Long, ByVal Id_Notable_Point As Long) As String
        Get
            Return "`" & CO_Column_Id_Caracterisitca.Replace("`", "") & "` = " & Id_Character & " AND EXISTS(SELECT * FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel_Estruturas.Replace("`", "") & "` `est` WHERE `est`.`" & CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point & "   AND `est`.`" & CO_Column_Id_Pn_Estruturas.Replace("`", "") & "` = `pri`.`" & CO_Column_Id_Pn_Estruturas.Replace("`", "") & "`)"
        End Get
    End Property
    ''' <summary>
    ''' Keeps notable points that have a mutual-use row for the given company.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Notable_Point_Mutual_Use(ByVal Id_Company_Mutual As Long) As String
        Get
            Return "EXISTS(SELECT * FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel_Usuo_Mutuo.Replace("`", "") & "` `uso` WHERE `uso`.`" & CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = `pri`.`id` AND `uso`.`id_empresa_usuo_mutuo` = " & Id_Company_Mutual & ")"
        End Get
    End Property
#End Region

#Region "Parametros de configuraçao"
    ''' <summary>
    ''' An administrador, matched case-insensitively, sees parameters with acesso 0 and up; any
    ''' other user sees only acesso 1 and up.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Setting_Parameters_Acess As String
        Get
            Return "`acesso` >= " & IIf(Usuario.Acess_Type.ToLower = "administrador", 0, 1)
        End Get
    End Property
    Public Shared ReadOnly Property CO_Criterio_Setting_Parameters_Filter(ByVal Criterion As String) As String
        Get
            Return "`nome` LIKE ('%" & Set_Escape_MySql_Text(Criterion.Trim) & "%') "
        End Get
    End Property
#End Region

#Region "Grupo Unidade de Medidor"

    ''' <summary>
    ''' Each group criterion is empty when its id in Criterion_Group_Unity is 0 or less, so callers
    ''' can leave the filter out; Criterion_Group_Unity must be assigned first.
    ''' </summary>
    Public Shared ReadOnly Property CO_Criterion_Tipo_Unidade_Grupo_Medidor As String
        Get
            Return IIf(Criterion_Group_Unity.Id_tipo_unidade_grupo_medidor > 0, "`id_tipo_unidade_grupo` = " & Criterion_Group_Unity.Id_tipo_unidade_grupo_medidor, "")
        End Get
    End Property
    Public Shared ReadOnly Property CO_Criterion_Tipo_Unidade_Grupo_Rele As String
        Get
            Return IIf(Criterion_Group_Unity.Id_tipo_unidade_grupo_rele > 0, "`id_tipo_unidade_grupo` = " & Criterion_Group_Unity.Id_tipo_unidade_grupo_rele, "")
        End Get
    End Property
    Public Shared ReadOnly Property CO_Criterion_Tipo_Unidade_Grupo_Transformador As String
        Get
            Return IIf(Criterion_Group_Unity.Id_tipo_unidade_grupo_transformador > 0, "`id_tipo_unidade_grupo` = " & Criterion_Group_Unity.Id_tipo_unidade_grupo_transformador, "")
        End Get
    End Property
    Public Shared ReadOnly Property CO_Criterion_Tipo_Unidade_Grupo_Compensador As String
        Get
            Return IIf(Criterion_Group_Unity.Id_tipo_unidade_grupo_compensador > 0, "`id_tipo_unidade_grupo` = " & Criterion_Group_Unity.Id_tipo_unidade_grupo_compensador, "")
        End Get
    End Property

#End Region


End Class
