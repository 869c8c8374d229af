Imports Falcon_Sup
Partial Public Class Clas_Objetos

#Region "WareHouse"
    Public Shared ReadOnly Property CO_Criterion_Tipo_Unidade_Grupo_Seccionador As String
        Get
            ' IIf evaluates both branches and returns Object, converted to String here. An id of 0
            ' or less gives "", so callers can leave the filter out.
            Return IIf(Criterion_Group_Unity.Id_tipo_unidade_grupo_seccionador > 0, "`id_tipo_unidade_grupo` = " & Criterion_Group_Unity.Id_tipo_unidade_grupo_seccionador, "")

        End Get
    End Property

    Public Shared ReadOnly Property CO_Criterion_Tipo_Unidade_Grupo_Regulador As String
        Get
            Return IIf(Criterion_Group_Unity.Id_tipo_unidade_grupo_regulador > 0, "`id_tipo_unidade_grupo` = " & Criterion_Group_Unity.Id_tipo_unidade_grupo_regulador, "")
        End Get
    End Property

    Public Shared ReadOnly Property CO_Criterion_Tipo_Unidade_Grupo_Transformador_Medida As String
        Get
            Return IIf(Criterion_Group_Unity.Id_tipo_unidade_grupo_tran_medida > 0, "`id_tipo_unidade_grupo` = " & Criterion_Group_Unity.Id_tipo_unidade_grupo_tran_medida, "")
        End Get
    End Property


#End Region

#Region "IP"

    Public Shared Property CO_Criterion_Field_Id_Tipo_Classe_Iluminacao_Publica As Long
        Get
            Return _Id_Tipo_Classe_Iluminacao_Publica
        End Get
        Set(value As Long)
            _Id_Tipo_Classe_Iluminacao_Publica = value
        End Set
    End Property

    Public Shared Property CO_Criterion_Field_Id_Tipo_Classe_Sub_Iluminacao_Publica As Long
        Get
            Return _Id_Tipo_Classe_Sub_Iluminacao_Publica
        End Get
        Set(value As Long)
            _Id_Tipo_Classe_Sub_Iluminacao_Publica = value
        End Set
    End Property

    Public Shared Property CO_Criterion_Field_Id_Tipo_Grupo_Tarifario_Iluminacao_Publica As Long
        Get
            Return _Id_Tipo_Grupo_Tarifario_Iluminacao_Publica
        End Get
        Set(value As Long)
            _Id_Tipo_Grupo_Tarifario_Iluminacao_Publica = value
        End Set
    End Property

    Public Shared Property CO_Criterion_Field_Id_Proprietario_Iluminacao_Publica As Long
        Get
            Return _Id_Proprietario_Iluminacao_Publica
        End Get
        Set(value As Long)
            _Id_Proprietario_Iluminacao_Publica = value
        End Set
    End Property

    Public Shared ReadOnly Property CO_Criterion_Tipo_Classe_Iluminacao_Publica As String
        Get
            ' Unlike the other criteria, there is no greater-than-zero test, so an unset value
            ' still produces "`id_tipo_classe` = 0".
            Return "`id_tipo_classe` = " & CO_Criterion_Field_Id_Tipo_Classe_Iluminacao_Publica
        End Get
    End Property

#End Region

#Region "Consumidor"

    Public Shared ReadOnly Property CO_Criterion_Id_Projeto(ByVal Txt_Id_Projeto As TextBox) As String
        Get
            ' Non-numeric or empty text is replaced by 0 before the comparison, so it yields "".
            ' Example: "12" gives "`id_projeto` = 12", while "abc", "0" or "-3" give "".
            Return IIf(IIf(IsNumeric(Txt_Id_Projeto.Text), Txt_Id_Projeto.Text, 0) > 0, "`id_projeto` = " & Txt_Id_Projeto.Text, "")
        End Get
    End Property

#End Region

#Region "Veiculo"

    Public Shared ReadOnly Property CO_Criterion_Tipo_Modelo_Veiculo(ByVal Txt_Id_Tipo_Marca_Veiculo As TextBox) As String
        Get
            ' Unlike the other text box criteria, this one starts with AND so it can be appended
            ' after an existing condition. An empty result adds nothing.
            Return IIf(IIf(IsNumeric(Txt_Id_Tipo_Marca_Veiculo.Text), Txt_Id_Tipo_Marca_Veiculo.Text, 0) > 0, "AND `id_tipo_marca_veiculo` = " & Txt_Id_Tipo_Marca_Veiculo.Text, "")
        End Get
    End Property

    Public Shared ReadOnly Property CO_Criterion_Patrimonio_Veiculo As String
        Get
            Return Integration_Config_Other_Database.DB_Patrimonio_Field_TUC & " = 615 AND " & Integration_Config_Other_Database.DB_Patrimonio_Criterion_Bem_Ativo
        End Get
    End Property


#End Region

#Region "Almoxarifado"

    Public Shared ReadOnly Property CO_Criterion_Id_Pn_Estruturas(ByVal Txt_Id_Pn_Estruturas As TextBox) As String
        Get
            Return IIf(IIf(IsNumeric(Txt_Id_Pn_Estruturas.Text), Txt_Id_Pn_Estruturas.Text, 0) > 0, "`id_pn_estruturas` = " & Txt_Id_Pn_Estruturas.Text, "")
        End Get
    End Property

#End Region

#Region "Vida"

    Public Shared ReadOnly Property CO_Criterion_Model_Order_Life As String
        Get
            ' The configured criterion is placed inside IN( ) as is, so it must already be a
            ' comma-separated list of SQL literals.
            Return Integration_Config_Other_Database.DB_Vida_Table_Field_Model_Order & " IN(" & Integration_Config_Other_Database.DB_Vida_Criterion_Model_Order & ")"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Criterion_Model_Order(Model_Order As String) As String
        Get
            ' Backslashes are doubled and single quotes doubled because both are special inside a
            ' MySQL string literal. Example: O'Brien\x becomes 'O''Brien\\x'.
            Return Integration_Config_Other_Database.DB_Vida_Table_Field_Model_Order & " ='" & Replace(Replace(Model_Order, "\", "\\"), "'", "''") & "'"
        End Get
    End Property

    Public Shared ReadOnly Property CO_Criterion_Acoc_Order_Life(ByVal Dtp_Start As DateTimePicker, Dtp_Finish As DateTimePicker) As String
        Get
            ' The OR group is wrapped in parentheses so it cannot mix with surrounding AND
            ' conditions, and the trailing space lets callers append directly. BETWEEN includes
            ' both end dates. Rows with a null date, '0000-00-00' or '1900-01-01' also match, so
            ' undated orders are never cut out by the range.
            Return "(" & Integration_Config_Other_Database.DB_Vida_Table_Field_Acoc_Order & " BETWEEN '" & Clas_Main.Set_Date_MySql(Dtp_Start.Value, False) & "' AND '" & Clas_Main.Set_Date_MySql(Dtp_Finish.Value, False) & "' OR ISNULL(" & Integration_Config_Other_Database.DB_Vida_Table_Field_Acoc_Order & ") OR " & Integration_Config_Other_Database.DB_Vida_Table_Field_Acoc_Order & " IN('0000-00-00','1900-01-01')) "
        End Get
    End Property


#End Region

#Region "Tipo Unidade Grupo"
#End Region

#Region "Methods"

    ''' <summary>
    ''' A phase or neutral flag counts only when both the conductor geometry and the conductor
    ''' formation set it. The length is then scaled as follows. With no flags, or neutral only, it
    ''' is Length. With phase only, it is Length × Amount_Phases. With both, it is Length ×
    ''' Amount_Wire. Example: Length 100, 3 phases, 4 wires gives 100, 300 or 400.
    ''' </summary>
    Public Shared Function Get_Total_Length(Id_Conductor_Segment As Long, Amount_Wire As Integer, Amount_Phases As Integer, ByVal Length As Double) As Double
        'Buscando o id da tabela geometrica do condutor
        Dim Id_Conductor_Geometry As Long = Get_Value_Field_Table(CO_Column_Id_Condutor_Geometria, CO_Table_Segmento_Condutor, "`id` = " & Id_Conductor_Segment, 0, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim Id_Conductor_Wiring As Long = Get_Value_Field_Table(CO_Column_Id_Condutor_Formacao, CO_Table_Segmento_Condutor, "`id` = " & Id_Conductor_Segment, 0, Clas_Main.Integracao.BD_Falcon, False, False)

        'Verificar os fios 
        Dim Phase_Wire As Boolean = Get_Value_Field_Table("fator_fase", CO_Table_Condutor_Geometria, "`id` = " & Id_Conductor_Geometry, False, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim Neutral_Wire As Boolean = Get_Value_Field_Table("fator_neutro", CO_Table_Condutor_Geometria, "`id` = " & Id_Conductor_Geometry, False, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim Phase_Wire_F As Boolean = Get_Value_Field_Table("fator_fase", CO_Table_Condutor_Formacao, "`id` = " & Id_Conductor_Wiring, False, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim Neutral_Wire_F As Boolean = Get_Value_Field_Table("fator_neutro", CO_Table_Condutor_Formacao, "`id` = " & Id_Conductor_Wiring, False, Clas_Main.Integracao.BD_Falcon, False, False)

        'Verificar os condutores 
        Dim Total_Length As Double = 0
        '1 - Deve considerar o comprimento informado
        If Phase_Wire = True Then Phase_Wire = Phase_Wire_F
        ' Together with the line above, each flag ends up as geometry AND formation. A false
        ' geometry flag is never turned on by the formation.
        If Neutral_Wire = True Then Neutral_Wire = Neutral_Wire_F
        If Phase_Wire = False AndAlso Neutral_Wire = False Then
            Total_Length = Length
            '2 - Deve multiplicar por n fases
        ElseIf Phase_Wire = True AndAlso Neutral_Wire = False Then
            Total_Length = Length * Amount_Phases
            '3 - Deve considerar o comprimento informado
        ElseIf Phase_Wire = False AndAlso Neutral_Wire = True Then
            Total_Length = Length
            '4 - Deve multiplicar por n fios
        ElseIf Phase_Wire = True AndAlso Neutral_Wire = True Then
            Total_Length = Length * Amount_Wire
        End If
        ' The four branches cover every flag combination, so Total_Length is always assigned. The
        ' initial 0 only survives when Length itself is 0.
        Return Total_Length
    End Function

    ''' <summary>
    ''' Uses the same geometry AND formation rule for the phase flag as Get_Total_Length. Result is
    ''' Length × (Amount_Phases when the flag is set, else 1) × Vl_Factor_Conversion. Example: 100 ×
    ''' 3 × 0.5 = 150, or 100 × 1 × 0.5 = 50 without the flag.
    ''' </summary>
    Public Shared Function Get_Kilo_Conductor_Phase(Id_Conductor_Segment As Long, Amount_Phases As Integer, ByVal Vl_Factor_Conversion As Double, ByVal Length As Double) As Double
        'Buscando o id da tabela geometrica
        Dim Id_Conductor_Geometry As Long = Get_Value_Field_Table(CO_Column_Id_Condutor_Geometria, CO_Table_Segmento_Condutor, "`id` = " & Id_Conductor_Segment, 0, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim Id_Conductor_Wiring As Long = Get_Value_Field_Table(CO_Column_Id_Condutor_Formacao, CO_Table_Segmento_Condutor, "`id` = " & Id_Conductor_Segment, 0, Clas_Main.Integracao.BD_Falcon, False, False)

        'Verificar os fios 
        Dim Phase_Wire As Boolean = Get_Value_Field_Table("fator_fase", CO_Table_Condutor_Geometria, "`id` = " & Id_Conductor_Geometry, False, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim Phase_Wire_F As Boolean = Get_Value_Field_Table("fator_fase", CO_Table_Condutor_Formacao, "`id` = " & Id_Conductor_Wiring, False, Clas_Main.Integracao.BD_Falcon, False, False)

        'Varificar se conta com condutores
        If Phase_Wire = True Then Phase_Wire = Phase_Wire_F

        'Calculando o comprimento total do condutor
        Return Length * IIf(Phase_Wire = True, Amount_Phases, 1) * Vl_Factor_Conversion

    End Function

    ''' <summary>
    ''' Unlike Get_Total_Length, a segment without neutral gives 0 here, not Length. Example: 100 ×
    ''' 0.5 = 50 with the neutral flag, 0 without it.
    ''' </summary>
    Public Shared Function Get_Kilo_Conductor_Neutral(Id_Conductor_Segment As Long, ByVal Vl_Factor_Conversion As Double, ByVal Length As Double) As Double
        'Buscando o id da tabela geometrica
        Dim Id_Conductor_Geometry As Long = Get_Value_Field_Table(CO_Column_Id_Condutor_Geometria, CO_Table_Segmento_Condutor, "`id` = " & Id_Conductor_Segment, 0, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim Id_Conductor_Wiring As Long = Get_Value_Field_Table(CO_Column_Id_Condutor_Formacao, CO_Table_Segmento_Condutor, "`id` = " & Id_Conductor_Segment, 0, Clas_Main.Integracao.BD_Falcon, False, False)

        'Verificar os fios 
        Dim Neutral_Wire As Boolean = Get_Value_Field_Table("fator_neutro", CO_Table_Condutor_Geometria, "`id` = " & Id_Conductor_Geometry, False, Clas_Main.Integracao.BD_Falcon, False, False)
        ' The neutral flag holds only when both geometry and formation set it.
        Dim Neutral_Wire_F As Boolean = Get_Value_Field_Table("fator_neutro", CO_Table_Condutor_Formacao, "`id` = " & Id_Conductor_Wiring, False, Clas_Main.Integracao.BD_Falcon, False, False)

        'Varificar se conta com condutores
        If Neutral_Wire = True Then Neutral_Wire = Neutral_Wire_F

        'Calculando o comprimento total do condutor
        Return Length * IIf(Neutral_Wire = True, 1, 0) * Vl_Factor_Conversion

    End Function

    REM Retorna um lista dos campos que sao obrigatorios retornando um erro genérico
    ''' <summary>
    ''' Retorna um lista dos campos que sao obrigatorios retornando um erro genérico
    ''' </summary>
    ''' <param name="Ctrl_Fields_Control_Required">Lista de controles que devem ser validados</param>
    ''' <param name="Table_Name">Nome da tabela</param>
    ''' <param name="Schema_Name">Nome do schema</param>
    ''' <param name="Regex">Definir se vai remover caracteres de formatação</param>
    ''' <returns>Lista com os campos que são obrigatórios</returns>
    ''' <remarks>
    ''' Passar a propriedade Me.Controls.Find("Cj_Cabecalho", True)
    ''' Usar Carctere: " * " para os erros de validação
    ''' </remarks>
    Public Shared Function Fields_Required(ByRef Ctrl_Fields_Control_Required As Control(), Table_Name As String, Optional Schema_Name As String = "", Optional Regex As Boolean = True) As String
        Dim Col_Fields_Required As String = String.Empty
        Dim N_Fields_Required As Integer = 0
        Dim Valid_Is_Required As Boolean = False
        Dim Column_Name As String = String.Empty
        Dim Col_Comment_Column As String = String.Empty
        'Caso o schema não tenha sido informado pegar o identificado como padrão pelo sistema.
        If Schema_Name.Trim().Length = 0 Then Schema_Name = Clas_MySQL.MySql_Schema_Name
        ' Controls are reported in the order they are passed. Each control name is normalized to a
        ' column name and checked against the schema. A txt_id holding "0" is excluded so a new
        ' record's id is never reported as missing.
        If Ctrl_Fields_Control_Required Is Nothing Then Return Col_Fields_Required
        For Each control As Control In Ctrl_Fields_Control_Required
            'Padronizando a string do controle
            Column_Name = Normalize_Column_Name(control.Name.ToString)
            'Validando os controles no Schema defino como adrão no MySQL
            Valid_Is_Required = Mod_Search_Setting.Valid_Column_Required(Table_Name, Column_Name, Schema_Name)
            'Caso Sejá o ID o mesmo não pode ser oigatório
            If control.Name.ToString.ToLower = "txt_id" And control.Text = "0" Then Valid_Is_Required = False
            'Validadno se é obrigatório
            If Valid_Is_Required = True Then
                'Verificando qual tipo de controle esta sendo tratado
                'Validando a qual tipo de controle
                If TypeOf (control) Is TextBox Then
                    'Validando se existe algum valor no campos caso o campos tenha algum caractere especial o mesmo devido serem removido através da função Remove_Character_Special
                    If Remove_Character_Special(CType(control, TextBox).Text, Regex).Replace("0", "").Length = 0 Then
                        ' Reaching here means the text was empty or only zeros after
                        ' Remove_Character_Special, so a value of 0 counts as missing. The label
                        ' falls back from the column comment, to the friendly name from settings,
                        ' to the normalized column name with underscores as spaces.
                        Col_Comment_Column = Mod_Structure_Table.Get_Column_Comment(Table_Name, Column_Name, Schema_Name)
                        If Col_Comment_Column.Trim().Length = 0 Then Col_Comment_Column = Mod_Search_Setting.Get_Column_Friend(Table_Name, Column_Name, Schema_Name)
                        If Col_Comment_Column.Trim().Length = 0 Then Col_Comment_Column = Mod_Head.Normalize_Table_Name(Column_Name).Replace("_", " ")
                        ' Names are joined with line breaks, and the first one has none in front.
                        Col_Fields_Required &= IIf(Col_Fields_Required.Trim.Length > 0, vbNewLine, "") & Col_Comment_Column
                        N_Fields_Required += 1
                    End If
                ElseIf TypeOf (control) Is ComboBox Then
                    'Validando se existe algum item selecionado na lista
                    If CType(control, ComboBox).Items.Count > 0 Then
                        ' A combo with no items is never reported. One with items but no selection
                        ' is reported even if text was typed into it.
                        If CType(control, ComboBox).SelectedIndex < 0 Then
                            Col_Comment_Column = Mod_Structure_Table.Get_Column_Comment(Table_Name, Column_Name, Schema_Name)
                            If Col_Comment_Column.Trim().Length = 0 Then Col_Comment_Column = Mod_Search_Setting.Get_Column_Friend(Table_Name, Column_Name, Schema_Name)
                            If Col_Comment_Column.Trim().Length = 0 Then Col_Comment_Column = Mod_Head.Normalize_Table_Name(Column_Name).Replace("_", " ")
                            Col_Fields_Required &= IIf(Col_Fields_Required.Trim.Length > 0, vbNewLine, "") & Col_Comment_Column
                            N_Fields_Required += 1
                        End If
                    End If
                ElseIf TypeOf (control) Is MaskedTextBox Then
                    'Validando se existe algum valor no campos caso o campos tenha algum caractere especial o mesmo devido serem removido através da função Remove_Character_Special
                    If Remove_Character_Special(CType(control, MaskedTextBox).Text, Regex).Replace("0", "").Length = 0 Then
                        ' MaskedTextBox does not derive from TextBox, so it reaches this branch
                        ' whatever the order of the TypeOf tests. It uses the same zero-as-empty
                        ' rule and label fallback as the TextBox branch.
                        Col_Comment_Column = Mod_Structure_Table.Get_Column_Comment(Table_Name, Column_Name, Schema_Name)
                        If Col_Comment_Column.Trim().Length = 0 Then Col_Comment_Column = Mod_Search_Setting.Get_Column_Friend(Table_Name, Column_Name, Schema_Name)
                        If Col_Comment_Column.Trim().Length = 0 Then Col_Comment_Column = Mod_Head.Normalize_Table_Name(Column_Name).Replace("_", " ")
                        Col_Fields_Required &= IIf(Col_Fields_Required.Trim.Length > 0, vbNewLine, "") & Col_Comment_Column
                        N_Fields_Required += 1
                    End If
                End If
            End If
        Next

        'Retornando os erros 
        If N_Fields_Required = 1 Then
            ' The heading is singular for one field and plural for more, and only the singular
            ' form gets a trailing space.
            Col_Fields_Required = " * O campo abaixo é obrigatório: " & vbNewLine & vbNewLine & Col_Fields_Required & " "
        ElseIf N_Fields_Required > 1 Then
            Col_Fields_Required = " * Os campos abaixo são obrigatórios: " & vbNewLine & vbNewLine & Col_Fields_Required
        End If
        ' An empty string means no required field is missing, so callers can test its length.
        Return Col_Fields_Required
    End Function

    ''' <summary>
    ''' Formatando o Text box para a quantidade de caso decimais validos para o campo selecionado
    ''' </summary>
    ''' <param name="sender">Controle</param>
    ''' <param name="Table_Name">Nome da tabela onde esta o campo</param>
    ''' <param name="Column_Name">Nome do campo</param>
    ''' <remarks>
    ''' Usado a Tag para guardar os valores de Precision e Scale da tabela informação
    ''' </remarks>
    Public Overloads Shared Sub Set_Format_Field_Decimal(ByRef sender As Object, Table_Name As String, Column_Name As String)
        'Verificando o controle e setando o valor do mesmo
        If TypeOf (sender) Is TextBox Then CType(sender, TextBox).Tag = Mod_Structure_Table.Get_Numeric_Precision(Table_Name.Replace("`", ""), Column_Name.Replace("`", ""), "") & ";" & Mod_Structure_Table.Get_Numeric_Scale(Table_Name.Replace("`", ""), Column_Name.Replace("`", ""), "")
    End Sub

    ''' <summary>
    ''' Formatando o Text box para a quantidade de caso decimais validos para o campo selecionado
    ''' </summary>
    ''' <param name="Control_Owner">Controle dono da coleção</param>
    ''' <param name="Table_name">Nome da tabela dos campos decimais</param>
    ''' <remarks>
    ''' Usado a Tag para guardar os valores de Precision e Scale da tabela informação
    ''' </remarks> 
    Public Overloads Shared Sub Set_Format_Field_Decimal(ByRef Control_Owner As Control, Table_name As String)
        ' Get_Columns_Name_Decimal returns a comma-separated list, and each name gets a "txt_"
        ' prefix to match the form's text boxes. Example: "valor,peso" looks for txt_valor and
        ' txt_peso.
        Dim Controls_Name() As String = Split(Mod_Structure_Table.Get_Columns_Name_Decimal(Table_name.Replace("`", ""), ""), ",")
        Dim controls As Control.ControlCollection = Control_Owner.Controls
        Dim found_controls() As Control = Nothing
        For Index As Integer = Controls_Name.GetLowerBound(0) To Controls_Name.GetUpperBound(0)
            Controls_Name(Index) = "txt_" & Controls_Name(Index)
            ' Find with True also searches nested containers, so boxes inside panels or group
            ' boxes are reached.
            found_controls = controls.Find(Controls_Name(Index).ToString, True)
            For Each control As Control In found_controls
                ' Tag holds "precision;scale", for example "10;2", in the same format as the
                ' single-control overload.
                If TypeOf (control) Is TextBox Then CType(control, TextBox).Tag = Mod_Structure_Table.Get_Numeric_Precision(Table_name.Replace("`", ""), Normalize_Column_Name(Controls_Name(Index)), "") & ";" & Mod_Structure_Table.Get_Numeric_Scale(Table_name.Replace("`", ""), Normalize_Column_Name(Controls_Name(Index)), "")
            Next
        Next
    End Sub

    ''' <summary>
    ''' Busca todos os controles na tabela de dependência e retorna em um Collection Controls
    ''' </summary>
    ''' <param name="Control_Owner">Form dono do grupo de controles</param>
    ''' <param name="Name_Control">Nome do controle</param>
    ''' <param name="Normalize">Normalizando o nome da tabela retirando quaisques acentiações</param>
    ''' <param name="Schema_Name">Nome do Schema vazio caso seja para pegar o schema do Management</param>
    ''' <param name="Object_Type">Se verdadeiro irá retornar os campos de objeto Cep</param>
    ''' <param name="Special_Andress">Se verdadeiro irá retornar endereços elétricos</param>
    ''' <param name="Restrict_Field">Diz se vai ser ou nao restrito os campos pelo nome do campos</param>
    ''' <param name="Prefix">Adiciona o Prefixo se o nome do Schema não tiver</param>
    ''' <param name="Column_Name_Restrict">Lista de campos para ser restringido os camposs</param>
    ''' <returns>Retorna uma collection contendo todos os controles encotrados</returns>
    Public Overloads Shared Function Get_Control_Fields_Sub_Tables(ByRef Control_Owner As Control, ByVal Name_Control As String, Optional Normalize As Boolean = True, Optional Schema_Name As String = "", Optional Object_Type As Boolean = True, Optional Special_Andress As Boolean = True, Optional Restrict_Field As Boolean = False, Optional Prefix As Boolean = False, Optional Column_Name_Restrict As String = "") As Control()


        ' The dependency lookup is keyed on the owner control's name, not on Name_Control.
        Dim Name_Cursor_Table As String = Normalize_Table_Name(Control_Owner.Name.ToString)
        Dim Column_Name_Field As String = String.Empty

        'Criando a variável de total de campos encotrados
        Dim C_Fields As Integer = 0
        Dim C_Fields_Tot As Integer = 0


        'Validando se existe a tabela com esse objetos
        If Name_Cursor_Table.Trim.Length > 0 Then

            'Ultilizando a view sera montado a controle de repetição que ultilizara os valores armazenados pelo 
            'cursor para ultilizalo como Select nas classes genericas
            If Mod_Structure_Table.Valid_Table_Exists("vw_" & Name_Cursor_Table.Replace("`", ""), "") = True Then Name_Cursor_Table = "vw_" & Name_Cursor_Table.Replace("`", "")

            ' By this point Name_Cursor_Table points at the vw_ view when one exists, otherwise at
            ' the table.
            If Normalize = True Then
                'Tratando o nome das tabelas
                Column_Name_Field = Mod_Head.Normalize_Table_Name(Name_Control)
            Else
                Column_Name_Field = Mod_Head.Normalize_Table_Name_Special(Name_Control)
            End If

            'Validando se sera acrescido o prefix se não existir
            If Prefix = True Then Schema_Name = Get_Schema_Name_Prefix(Schema_Name)

            'Rotina para identificar o vetor e retornar o mesmo 
            If Name_Control.ToLower.Contains(CO_Schema_Warehouse.ToLower) AndAlso Name_Control.ToLower.Contains("_neutro") AndAlso Not Column_Name_Field.Trim.ToLower.Contains("_neutro") Then
                ' InStrRev gives the 1-based position of the last underscore, and Substring(pos -
                ' 1) keeps everything from that underscore on. Example: a name ending in "_Neutro"
                ' appends "_neutro" when normalization dropped it.
                Column_Name_Field &= Name_Control.Substring(InStrRev(Name_Control, "_") - 1).ToLower

            End If
            'Criando o coleção de objetos que ira ser retornada
            Dim Controls_Name() As String = Split(Mod_Search_Setting.Get_Columns_Dependency(Name_Cursor_Table, Column_Name_Field, Schema_Name, Object_Type, Special_Andress, Restrict_Field, Column_Name_Restrict), ",")
            ' Sized to the full dependency list before knowing how many controls are on the form.
            Dim Words_Control(Controls_Name.GetUpperBound(0)) As Control

            'Varificando os controles existentes
            Dim controls As Control.ControlCollection = Control_Owner.Controls
            Dim found_controls() As Control = Nothing
            ' C_Fields counts names with at least one match, while C_Fields_Tot counts every name.
            ' Matches are packed at the front of Words_Control, so array positions no longer line
            ' up with Controls_Name.
            For Index As Integer = Words_Control.GetLowerBound(0) To Words_Control.GetUpperBound(0)
                'Validando se o controle existe
                found_controls = controls.Find(Controls_Name(Index).ToString, True)
                If found_controls.Length > 0 Then
                    'Validando se existe controles na tela
                    For Each control As Control In found_controls
                        If TypeOf (control) Is TextBox Then
                            ' When several TextBoxes share the name, the last one found wins. A
                            ' name matched only by non-TextBox controls still advances C_Fields
                            ' and leaves a Nothing slot.
                            Words_Control(C_Fields) = CType(control, TextBox)
                        End If
                    Next
                    ' The array is later trimmed to C_Fields entries, so when nothing is found the
                    ' result is an empty array, not Nothing.
                    C_Fields += 1
                End If
                C_Fields_Tot += 1
            Next
            'Validando se é necessário redimensinar o vetor já que existiu divergencia entre os controles que são identificados no campo de dependencias
            'e os controles identificados na tela
            If C_Fields <> C_Fields_Tot Then ReDim Preserve Words_Control(C_Fields - 1)

            'Retornando o valor da coleção
            Return Words_Control
        Else
            ' Nothing is returned only when the owner's normalized name is empty, so callers must
            ' handle both Nothing and an empty array.
            Return Nothing
        End If
    End Function


    REM Verify that are GDB exist
    ''' <summary>
    ''' Retorna a existencia do banco de veiculo
    ''' </summary>
    ''' <returns>Valor boolean que indica se o banco de veiculo esta configurado</returns>
    Public Overloads Shared Function Valid_Exist_DB_Vehicle() As Boolean
        ' A database counts as configured when its name is not blank after trimming.
        Return Clas_Main.Integracao.BD_Veiculos.Trim.Length > 0
    End Function

    REM Verify that are GDB exist
    ''' <summary>
    ''' Retorna a existencia do banco de patrimonio
    ''' </summary>
    ''' <returns>Valor boolean que indica se o banco de patrimonio esta configurado</returns>
    Public Overloads Shared Function Valid_Exist_DB_Patrimony() As Boolean
        Return Clas_Main.Integracao.BD_Imob.Trim.Length > 0
    End Function


    ''' <summary>
    ''' Retorna se o schema é o de almoxarifado
    ''' </summary>
    ''' <param name="Schema_Name">Nome do schema</param>
    ''' <returns>Valor boolean que indica se o banco é de almoxarifado</returns>
    Public Overloads Shared Function Valid_Schema_Warehouse(Schema_Name As String) As Boolean
        ' This is a substring match, so any schema name containing the warehouse database name
        ' returns True.
        Return Schema_Name.ToLower.Contains(Clas_Main.Integracao.BD_Almox.ToLower)
    End Function


    REM Verify that are GDB exist
    ''' <summary>
    ''' Retorna a existencia do banco de vida
    ''' </summary>
    ''' <returns>Valor boolean que indica se o banco de vida esta configurado</returns>
    Public Overloads Shared Function Valid_Exist_DB_Life() As Boolean
        Return Clas_Main.Integracao.BD_Vida.Trim.Length > 0
    End Function

    ''' <summary>
    ''' Retorna se a tabela é do tipo life sistema vida
    ''' </summary>
    ''' <returns>Valor boolean que indica se a tabela é do sistema vida</returns>
    Public Overloads Shared Function Valid_Table_Life(Table_name As String) As Boolean
        ' True when "_" plus the life schema name appears anywhere in the table name.
        Return Table_name.ToLower.Contains("_" & CO_Schema_Life.ToLower)
    End Function

    ''' <summary>
    ''' Retorna se o schema é o de vida
    ''' </summary>
    ''' <returns>Valor boolean que indica se o schema é o de vida</returns>
    Public Overloads Shared Function Valida_Schema_Life(Schema_Name As String) As Boolean
        Return Schema_Name.ToLower.Contains(Clas_Main.Integracao.BD_Vida.ToLower)
    End Function

    ''' <summary>
    ''' Retorna a existencia do banco de Medição
    ''' </summary>
    ''' <returns>Valor boolean que indica se o banco de Medição esta configurado</returns>
    Public Overloads Shared Function Valid_Exists_Db_Meterage() As Boolean
        Return Clas_Main.Integracao.BD_Medicao.Trim.Length > 0
    End Function


    ''' <summary>
    ''' Retorna se a tabela é do tipo meterage sistema medição
    ''' </summary>
    ''' <returns>Valor boolean que indica se a tabela é do sistema medição</returns>
    Public Overloads Shared Function Valid_Table_Meterage(Table_name As String) As Boolean
        Return Table_name.ToLower.Contains("_" & CO_Schema_Meterage)
    End Function


    ''' <summary>
    ''' Valida se o nome da tabela utiliza prefixo de tabela de cep
    ''' </summary>
    ''' <param name="Table_Name">Nome da tabela</param>
    ''' <returns>Retorna valor indentificando que a tabela é do cep</returns>
    ''' <remarks>Sub rotina genérica que valida objeti criados através de um vetor de tabelas</remarks>
    Public Overloads Shared Function Valid_Table_Cep(Table_Name As String) As Boolean
        'Variáveis do filtro Schema
        Dim Table_tmp() As String = Get_Tables_Cep()
        ' Backticks and every "cep_" are stripped before an exact, case-sensitive lookup. Example:
        ' "`cep_bairro`" matches, "cep_Bairro" does not.
        Dim Result As Integer = Array.IndexOf(Table_tmp, Table_Name.Replace("`", "").Replace("cep_", ""))
        'Validando o valor encontrado no vetor responsável por ver
        'Caso o valor encontrado seja maior ou igual a 0 então retorna verdadeiro senão retorna falso
        Return Result >= 0
    End Function

    ''' <summary>
    ''' Carrega a lista de prefixo das tabelas genéricas cep
    ''' </summary>
    ''' <returns>Valor das tabelas na base cep </returns>
    Private Shared Function Get_Tables_Cep() As String()
        Return {"uf", "cidade", "distrito", "bairro", "logradouro"}
    End Function

    ''' <summary>
    ''' Identifica os controles para cep critérios
    ''' </summary>
    ''' <param name="Control_Owner">Grupo de controles dono</param>
    ''' <returns>Vetor de controles</returns>
    Private Overloads Shared Function Get_Control_Criterion_Clear_Address(ByRef Control_Owner As Control) As Control()
        ' Omits UF, whereas Get_Control_Criterion_Address omits Logradouro. Slots keep the order
        ' of Controls_Name and stay Nothing when a box is not found.
        Dim Controls_Name() As String = {"Txt_Id_Cep_Cidade", "Txt_Id_Cep_Distrito", "Txt_Id_Cep_Bairro", "Txt_Id_Cep_Logradouro"}
        Dim Words_Control(Controls_Name.GetUpperBound(0)) As Control
        Dim controls As Control.ControlCollection = Control_Owner.Controls
        Dim found_controls() As Control = Nothing
        For Index As Integer = Words_Control.GetLowerBound(0) To Words_Control.GetUpperBound(0)
            found_controls = controls.Find(Controls_Name(Index).ToString, True)
            For Each control As Control In found_controls
                If TypeOf (control) Is TextBox Then
                    Words_Control(Index) = CType(control, TextBox)
                End If
            Next
        Next

        Return Words_Control
    End Function

    ''' <summary>
    ''' Criando a método estático que executa os criterios ids para os campos de cep
    ''' </summary>
    ''' <param name="Control_Owner">Controle que sera ultilizado para montagem</param>
    ''' <returns>Vetor de controles</returns>
    ''' <remarks>Criterio de ids de cep path/texto/indentificados</remarks>
    Private Shared Function Get_Control_Criterion_Address(ByRef Control_Owner As Control) As Control()
        Dim Controls_Name() As String = {"Txt_Id_Cep_Uf", "Txt_Id_Cep_Cidade", "Txt_Id_Cep_Distrito", "Txt_Id_Cep_Bairro"}
        Dim Words_Control(Controls_Name.GetUpperBound(0)) As Control
        Dim controls As Control.ControlCollection = Control_Owner.Controls
        Dim found_controls() As Control = Nothing
        For Index As Integer = Words_Control.GetLowerBound(0) To Words_Control.GetUpperBound(0)
            found_controls = controls.Find(Controls_Name(Index).ToString, True)
            For Each control As Control In found_controls
                If TypeOf (control) Is TextBox Then
                    Words_Control(Index) = CType(control, TextBox)
                End If
            Next
        Next

        Return Words_Control
    End Function

    ''' <summary>
    ''' Função statica responsável por carregar os controles de regras de cep ids
    ''' </summary>
    ''' <param name="Control_Owner">Controle dono do formulário que os controle serão validados</param>
    ''' <returns>Vertor de controle a serem ultilizado</returns>
    Private Shared Function Get_Control_Rule_Address_Id(ByRef Control_Owner As Control) As TextBox()
        ' Index i here pairs with index i in Get_Control_Rule_Address_Ds, from UF down to
        ' Logradouro. Missing boxes leave Nothing at their slot.
        Dim Controls_Name() As String = {"Txt_Id_Cep_Uf", "Txt_Id_Cep_Cidade", "Txt_Id_Cep_Distrito", "Txt_Id_Cep_Bairro", "Txt_Id_Cep_Logradouro"}
        Dim Words_Control(Controls_Name.GetUpperBound(0)) As TextBox
        Dim controls As Control.ControlCollection = Control_Owner.Controls
        Dim found_controls() As Control = Nothing
        For Index As Integer = Words_Control.GetLowerBound(0) To Words_Control.GetUpperBound(0)
            found_controls = controls.Find(Controls_Name(Index).ToString, True)
            For Each control As Control In found_controls
                If TypeOf (control) Is TextBox Then
                    Words_Control(Index) = CType(control, TextBox)
                End If
            Next
        Next

        Return Words_Control
    End Function

    ''' <summary>
    ''' Função statica responsável por carregar os controles de regras de cep descrição
    ''' </summary>
    ''' <param name="Control_Owner">Controle dono do formulário que os controle serão validados</param>
    ''' <returns>Vertor de controle a serem ultilizado</returns>
    Private Shared Function Get_Control_Rule_Address_Ds(ByRef Control_Owner As Control) As TextBox()
        ' Same five positions as Get_Control_Rule_Address_Id, so id and description boxes can be
        ' paired by index.
        Dim Controls_Name() As String = {"Txt_Ds_Cep_Uf", "Txt_Ds_Cep_Cidade", "Txt_Ds_Cep_Distrito", "Txt_Ds_Cep_Bairro", "Txt_Ds_Cep_Logradouro"}
        Dim Words_Control(Controls_Name.GetUpperBound(0)) As TextBox
        Dim controls As Control.ControlCollection = Control_Owner.Controls
        Dim found_controls() As Control = Nothing
        For Index As Integer = Words_Control.GetLowerBound(0) To Words_Control.GetUpperBound(0)
            found_controls = controls.Find(Controls_Name(Index).ToString, True)
            For Each control As Control In found_controls
                If TypeOf (control) Is TextBox Then
                    Words_Control(Index) = CType(control, TextBox)
                End If
            Next
        Next

        Return Words_Control
    End Function

#End Region

End Class
