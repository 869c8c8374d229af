Imports System.Windows.Forms
Imports System.Reflection
Imports Falcon_Sup


Partial Public Module Mod_Business_Rules

#Region "Regras de Negócio Globais"

    Public Function Get_Criterion_Segmento_Baixa_Tensao_Search_Sub_Tables(ByRef Form_Owner As System.Windows.Forms.Form, ByRef sender As Object) As String

        Dim Results As String = String.Empty

        ' Picks the parent filter for the lookup opened by sender. Any other table returns an
        ' empty criterion.
        If Normalize_Table_Name(sender.Name.ToString) = CO_Table_Alimentador Then

            ' The filter value comes from the parent's Id textbox on the owner form. Its name is
            ' the Id prefix, "_" and the proper-cased table name, e.g. prefix Txt_Id with table
            ' subestacao gives Txt_Id_Subestacao.
            Results = "`" + CO_Column_Id_Subestacao.Replace("`", "") + "` = " + CStr(Get_Value_Field_Id(Form_Owner, CO_TextBox_Id + "_" + StrConv(CO_Table_Subestacao, VbStrConv.ProperCase)))

        ElseIf Normalize_Table_Name(sender.Name.ToString) = CO_Table_Un_Transformador Then

            ' Transformers are filtered by the feeder chosen on the same form, so the feeder must
            ' be selected first.
            Results = "`" + CO_Column_Id_Alimentador.Replace("`", "") + "` = " + CStr(Get_Value_Field_Id(Form_Owner, CO_TextBox_Id + "_" + StrConv(CO_Table_Alimentador, VbStrConv.ProperCase)))

        End If

        Return Results

    End Function

#End Region

#Region "Regra de Negócio para Seleção de Segmento de Média Tensão"

    ''' <summary>
    ''' Valor default para <strong>Situação Instalado do Segmento de Média Tensão.</strong>
    ''' </summary>
    ''' <returns>long</returns>
    Public ReadOnly Property Id_Segment_Medium_Voltage_Situation_Installed As Long
        Get
            ' The situation ids 1 to 5 are written literally into the search criteria below. They
            ' must equal the keys of the segment situation table.
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Valor default para <strong>Situação Retirado do Segmento de Média Tensão.</strong>
    ''' </summary>
    ''' <returns>long</returns>
    Public ReadOnly Property Id_Segment_Medium_Voltage_Situation_Retired As Long
        Get
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' Valor default para <strong>Situação Desativado do Segmento de Média Tensão.</strong>
    ''' </summary>
    ''' <returns>long</returns>
    Public ReadOnly Property Id_Segment_Medium_Voltage_Situation_Deactive As Long
        Get
            Return 3
        End Get
    End Property

    ''' <summary>
    ''' Valor default para <strong>Situação Construcão do Segmento de Média Tensão.</strong>
    ''' </summary>
    ''' <returns>long</returns>
    Public ReadOnly Property Id_Segment_Medium_Voltage_Situation_Construction As Long
        Get
            Return 4
        End Get
    End Property

    ''' <summary>
    ''' Valor default para <strong>Situação Projeto do Segmento de Média Tensão.</strong>
    ''' </summary>
    ''' <returns>long</returns>
    Public ReadOnly Property Id_Segment_Medium_Voltage_Situation_Project As Long
        Get
            Return 5
        End Get
    End Property

    ''' <summary>
    ''' Formação do critério de pesquisa para as protypes dos segmento de Média Tensão com <strong>Situação Instalado.</strong>
    ''' </summary>
    ''' <returns>Retorna string para o critério de pesquisa.</returns>
    Public Function Get_Criterion_Plot_Segment_Medium_Voltage_Situation_Installed() As String
        ' Backticks are stripped from the column constant and then re-added, so the name is quoted
        ' exactly once either way. A constant of "`x`" or "x" both give "`x` = 1".
        Return "`" + CO_Column_Id_Situacao_Segmento_Media_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Medium_Voltage_Situation_Installed)
    End Function

    ''' <summary>
    ''' Formação do critério de pesquisa para as protypes dos segmento de Média Tensão com <strong>Situação Retirado.</strong>
    ''' </summary>
    ''' <returns>Retorna string para o critério de pesquisa.</returns>
    Public Function Get_Criterion_Plot_Segment_Medium_Voltage_Situation_Retired() As String
        Return "`" + CO_Column_Id_Situacao_Segmento_Media_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Medium_Voltage_Situation_Retired)
    End Function

    ''' <summary>
    ''' Formação do critério de pesquisa para as protypes dos segmento de Média Tensão com <strong>Situação Desativado.</strong>
    ''' </summary>
    ''' <returns>Retorna string para o critério de pesquisa.</returns>
    Public Function Get_Criterion_Plot_Segment_Medium_Voltage_Situation_Deactive() As String
        Return "`" + CO_Column_Id_Situacao_Segmento_Media_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Medium_Voltage_Situation_Deactive)
    End Function

    ''' <summary>
    ''' Formação do critério de pesquisa para as protypes dos segmento de Média Tensão com <strong>Situação Construção.</strong>
    ''' </summary>
    ''' <returns>Retorna string para o critério de pesquisa.</returns>
    Public Function Get_Criterion_Plot_Segment_Medium_Voltage_Situation_Construction() As String
        Return "`" + CO_Column_Id_Situacao_Segmento_Media_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Medium_Voltage_Situation_Construction)
    End Function

    ''' <summary>
    ''' Formação do critério de pesquisa para as protypes dos segmento de Média Tensão com <strong>Situação Projeto.</strong>
    ''' </summary>
    ''' <returns>Retorna string para o critério de pesquisa.</returns>
    Public Function Get_Criterion_Plot_Segment_Medium_Voltage_Situation_Project() As String
        Return "`" + CO_Column_Id_Situacao_Segmento_Media_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Medium_Voltage_Situation_Project)
    End Function

    ''' <summary>
    ''' Seleciona pesquisa da Situação do Segmento de Média Tensão DMV válidas conforme o <paramref name="Id_Type_Pnt_Movement">Movimento</paramref>
    ''' </summary>
    ''' <param name="Id_Type_Pnt_Movement">Informe o ID do: <strong>Movimento.</strong></param>
    ''' <returns>Retorna string para o critério de pesquisa.</returns>
    ''' <remarks>Regras para seleção. <para>Projeto -> Projeto. Demais movimentos -> Construção.</para></remarks>
    Public Function Get_Criterion_Segment_Medium_Voltage_Situation_Dmv(ByVal Id_Type_Pnt_Movement As Long) As String

        ' Only the project movement maps to the Project situation. Every other id, including
        ' unknown ones, falls to Construction. Keep this in step with
        ' Get_Id_Situation_Segment_Medium_Voltage_Dmv.
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Get_Criterion_Plot_Segment_Medium_Voltage_Situation_Project()

            Case Else
                Return Get_Criterion_Plot_Segment_Medium_Voltage_Situation_Construction()
        End Select

    End Function

    ''' <summary>
    ''' Procura e retorna o identificador da situação do segmento de Média Tensão conforme as regras para <strong>Auto Gestão DMV</strong>.
    ''' </summary>
    ''' <returns>Identificador da situação do segmento de Média Tensão.</returns>
    Public Function Get_Id_Situation_Segment_Medium_Voltage_Dmv(ByVal Id_Type_Pnt_Movement As Long) As Long

        ' Mirrors Get_Criterion_Segment_Medium_Voltage_Situation_Dmv so the id saved and the id
        ' searched agree. Changing one without the other breaks that pairing.
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Id_Segment_Medium_Voltage_Situation_Project

            Case Else
                Return Id_Segment_Medium_Voltage_Situation_Construction
        End Select

    End Function

    Public Function Get_Criterion_Segmento_Media_Tensao_Search_Sub_Tables(ByRef Form_Owner As System.Windows.Forms.Form, ByRef sender As Object, Optional Value_Aux As Boolean = False) As String

        Dim Results As String = String.Empty

        If Normalize_Table_Name(sender.Name.ToString) = CO_Table_Alimentador Then

            Results = "`" + CO_Column_Id_Subestacao.Replace("`", "") + "` = " + CStr(Get_Value_Field_Id(Form_Owner, CO_TextBox_Id + "_" + StrConv(CO_Table_Subestacao, VbStrConv.ProperCase)))

        ElseIf Normalize_Table_Name(sender.Name.ToString) = CO_Table_Tipo_Fase_Conexao Then

            ' For the phase-connection table a criterion is built only when Value_Aux is True.
            ' Otherwise the lookup gets no filter.
            If Value_Aux Then
                Results = Get_Criterion_Type_Phase_Connection_Not_Neutral()
            End If

        End If

        Return Results

    End Function

#End Region

#Region "Regra de Negócio para Seleção de Ramal de Ligação"

    ''' <summary>
    ''' Valor default para <strong>Situação Instalado do Ramal de Ligação.</strong>
    ''' </summary>
    ''' <returns>long</returns>
    Public ReadOnly Property Id_Call_Extension_Situation_Installed As Long
        Get
            ' The call-extension situation ids 1 to 4 are used literally in criteria. They are
            ' separate from the medium-voltage segment ids even where the numbers coincide.
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Valor default para <strong>Situação Retirado do Ramal de Ligação.</strong>
    ''' </summary>
    ''' <returns>long</returns>
    Public ReadOnly Property Id_Call_Extension_Situation_Retired As Long
        Get
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' Valor default para <strong>Situação Sem Bong do Ramal de Ligação.</strong>
    ''' </summary>
    ''' <returns>long</returns>
    Public ReadOnly Property Id_Call_Extension_Situation_No_Bong As Long
        Get
            Return 3
        End Get
    End Property

    ''' <summary>
    ''' Valor default para <strong>Situação Inexistente do Ramal de Ligação.</strong>
    ''' </summary>
    ''' <returns>long</returns>
    Public ReadOnly Property Id_Call_Extension_Situation_Inexistent As Long
        Get
            Return 4
        End Get
    End Property

    ''' <summary>
    ''' Verifica se o Ramal está sendo usado.
    ''' </summary>
    ''' <param name="Id_Call_Extension">Informe o ID do <strong>Ramal de Ligação</strong></param>
    ''' <returns>True. Existe | False. Não existe.</returns>
    Public Function IsValid_Call_Extension_In_Use(ByVal Id_Call_Extension As Long) As Boolean

        ' Any consumer row in the view that references this call extension counts as in use.
        Return Count_Registry_Table(CO_View_Un_Consumidor, "`" + CO_Column_Id_Ramal_Ligacao.Replace("`", "") + "` = " + CStr(Id_Call_Extension), Clas_Main.Integracao.BD_Falcon)

    End Function

    ''' <summary>
    ''' Formação do critério de pesquisa para as protypes do Ramal de Ligação com <strong>Situação Sem Bong.</strong>
    ''' </summary>
    ''' <returns>Retorna string para o critério de pesquisa.</returns>
    Public Function Get_Criterion_Plot_Call_Extesion_Situation_No_Bong() As String
        Return "`" + CO_Column_Id_Situacao_Ramal_Ligacao.Replace("`", "") + "` = " + CStr(Id_Call_Extension_Situation_No_Bong)
    End Function

    ''' <summary>
    ''' Formação do critério de pesquisa para as protypes do Ramal de Ligação com <strong>Situação Instalado.</strong>
    ''' </summary>
    ''' <returns>Retorna string para o critério de pesquisa.</returns>
    Public Function Get_Criterion_Plot_Call_Extension_Situation_Installed() As String
        Return "`" + CO_Column_Id_Situacao_Ramal_Ligacao.Replace("`", "") + "` = " + CStr(Id_Call_Extension_Situation_Installed)
    End Function

    Public Function Get_Criterion_Ramal_Ligacao_Search_Sub_Tables(ByRef Form_Owner As System.Windows.Forms.Form, ByRef sender As Object) As String

        Dim Results As String = String.Empty

        If Normalize_Table_Name(sender.Name.ToString) = CO_Table_Alimentador Then

            Results = "`" + CO_Column_Id_Subestacao.Replace("`", "") + "` = " + CStr(Get_Value_Field_Id(Form_Owner, CO_TextBox_Id + "_" + StrConv(CO_Table_Subestacao, VbStrConv.ProperCase)))

        ElseIf Normalize_Table_Name(sender.Name.ToString) = CO_Table_Un_Transformador Then

            Results = "`" + CO_Column_Id_Alimentador.Replace("`", "") + "` = " + CStr(Get_Value_Field_Id(Form_Owner, CO_TextBox_Id + "_" + StrConv(CO_Table_Alimentador, VbStrConv.ProperCase)))

        ElseIf Normalize_Table_Name(sender.Name.ToString.ToLower) = CO_Table_Segmento_Condutor.ToLower Then

            ' The phase/pole filter reads the textbox named literally Txt_Id_Tipo_Fases_Polos, not
            ' a name derived from CO_TextBox_Id.
            Results = "`" + CO_Column_Id_Tipo_Fases_Polos.Replace("`", "") + "`  = " + CStr(Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fases_Polos"))

        End If

        Return Results

    End Function

    ''' <summary>
    ''' Verifica se o Ramal de Ligação já foi movimentado conforme o PAT. 
    ''' </summary>
    ''' <param name="Id_Call_Extension">Informe código do <strong>Ramal de Ligação</strong></param>
    ''' <param name="Id_Pat">Informe o código do <strong>P.A.T.</strong></param>
    ''' <returns>True. Existe | False. Não existe.</returns>
    Public Function Valid_Exists_Movto_Call_Extension_Dmv_Pat(ByVal Id_Call_Extension As Double, ByVal Id_Pat As Double) As Boolean

        ' Checks the call extension together with the PAT, so the same call extension under a
        ' different PAT is not found.
        Return Valid_Registry_Table("`id`", CO_Table_Ramal_Ligacao_Dmv, "`" + CO_Column_Id_Ramal_Ligacao.Replace("`", "") + "` = " + CStr(Id_Call_Extension) + " AND " +
                             "`id_pat` = " + CStr(Id_Pat), Clas_Main.Integracao.BD_Falcon)

    End Function

#End Region

#Region "Regras Únicas"

    ''' <summary>
    ''' Verificar se a combinação Grupo de Tensão, Classe e Grupo Tarifário existem nas regra de negócio.
    ''' </summary>
    ''' <param name="tipo_grupo_tensao">Objeto ComboBox referente <strong>Grupo de Tensão</strong></param>
    ''' <param name="tipo_classe_sub">Objeto ComboBox referente <strong>Classe de Subestação</strong></param>
    ''' <param name="tipo_grupo_tarifario">Objeto ComboBox referente <strong>Grupo Tarifário</strong></param>
    ''' <returns>True. Se combinação de acordo com as regras, False. Se não está de acordo com as regras</returns>
    Public Function IsValid_Rule_Gru_Clas_Tar(tipo_grupo_tensao As Object, tipo_classe_sub As Object, tipo_grupo_tarifario As Object) As Boolean

        ' Results starts as True. If any guard below fails, the combination is accepted without
        ' consulting the rule table. That covers wrong control names, non-TextBox controls,
        ' non-numeric text, or an id of zero or less.
        Dim Results As Boolean = True

        ' The three controls must be named after their tables (backticks removed) in this exact
        ' argument order. Passing them in another order skips the check and returns True.
        If Normalize_Table_Name(tipo_grupo_tensao.Name.ToString) = CO_Table_Tipo_Grupo_Tensao.Replace("`", "") And Normalize_Table_Name(tipo_classe_sub.Name.ToString) = CO_Table_Tipo_Classe_Sub.Replace("`", "") And Normalize_Table_Name(tipo_grupo_tarifario.Name.ToString) = CO_Table_Tipo_Grupo_Tarifario.Replace("`", "") Then

            If TypeOf tipo_grupo_tensao Is TextBox And TypeOf tipo_classe_sub Is TextBox And TypeOf tipo_grupo_tarifario Is TextBox Then

                ' Only the Id textboxes qualify, not description fields of the same table. The
                ' name prefix is compared case-insensitively against CO_TextBox_Id.
                If Microsoft.VisualBasic.Left(tipo_grupo_tensao.Name.ToString, CO_TextBox_Id.Length).ToLower = CO_TextBox_Id.ToLower And
                    Microsoft.VisualBasic.Left(tipo_classe_sub.Name.ToString, CO_TextBox_Id.Length).ToLower = CO_TextBox_Id.ToLower And
                    Microsoft.VisualBasic.Left(tipo_grupo_tarifario.Name.ToString, CO_TextBox_Id.Length).ToLower = CO_TextBox_Id.ToLower Then

                    ' IsNumeric guards the CLng calls that follow. VB "And" does not
                    ' short-circuit, so all three texts are tested every time.
                    If IsNumeric(tipo_grupo_tensao.Text) And IsNumeric(tipo_classe_sub.Text) And IsNumeric(tipo_grupo_tarifario.Text) Then

                        If CLng(tipo_grupo_tensao.Text) > 0 And CLng(tipo_classe_sub.Text) > 0 And CLng(tipo_grupo_tarifario.Text) > 0 Then

                            ' All three ids must match one row of the rule table. Each part alone
                            ' being valid is not enough.
                            Results = Valid_Registry_Table("`id`", "`" + CO_Table_Rule_Gru_Clas_Tar.Replace("`", "") + "`", "`id_tipo_grupo_tensao` = " + CStr(CLng(tipo_grupo_tensao.Text)) + " AND " +
                                                           "`id_tipo_classe_sub` = " + CStr(CLng(tipo_classe_sub.Text)) + " AND " +
                                                           "`id_tipo_grupo_tarifario` = " + CStr(CLng(tipo_grupo_tarifario.Text)), "")
                        End If

                    End If

                End If

            End If

        End If

        Return Results

    End Function

    ''' <summary>
    ''' Verificar se combinação das Regras para os Transformadores com as fases Primárias, Secundárias e Terciárias existe.
    ''' </summary>
    ''' <param name="Id_Type_Transformer">Informa código do <strong>Tipo de Transformador</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Primary">Informa código do <strong>Tipo de Fase/Conexão Primária</strong></param>
    ''' <returns>True. Se encontrado, False. Não foi encontrado.</returns>
    Public Function IsValid_Rule_Phase_Primary_Type_Transformer(ByVal Id_Type_Transformer As Double, ByVal Id_Type_Phase_Connection_Primary As Double) As Boolean

        ' Matches on transformer type and primary phase only. Any rule row with that pair passes,
        ' whatever its secondary and tertiary values.
        Return Valid_Registry_Table("`id`", "`rule_phase_type_transformer`", "`id_type_transformer` = " + CStr(Id_Type_Transformer) + " AND " +
                        "`id_type_phase_connection_primary` = " + CStr(Id_Type_Phase_Connection_Primary), Clas_Main.Integracao.BD_Falcon)

    End Function

    ''' <summary>
    ''' Verificar se combinação das Regras para os Transformadores com as fases Primárias, Secundárias e Terciárias existe.
    ''' </summary>
    ''' <param name="Id_Type_Transformer">Informa código do <strong>Tipo de Transformador</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Primary">Informa código do <strong>Tipo de Fase/Conexão Primária</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Secondary">Informa código do <strong>Tipo de Fase/Conexão Secundária</strong></param>
    ''' <returns>True. Se encontrado, False. Não foi encontrado.</returns>
    Public Function IsValid_Rule_Phase_Secondary_Type_Transformer(ByVal Id_Type_Transformer As Double, ByVal Id_Type_Phase_Connection_Primary As Double, ByVal Id_Type_Phase_Connection_Secondary As Double) As Boolean

        ' Adds the secondary phase to the primary check. The tertiary value is not constrained.
        Return Valid_Registry_Table("`id`", "`rule_phase_type_transformer`", "`id_type_transformer` = " + CStr(Id_Type_Transformer) + " AND " +
                                    "`id_type_phase_connection_primary` = " + CStr(Id_Type_Phase_Connection_Primary) + " AND " +
                                    "`id_type_phase_connection_secondary` = " + CStr(Id_Type_Phase_Connection_Secondary), Clas_Main.Integracao.BD_Falcon)

    End Function

    ''' <summary>
    ''' Verificar se combinação das Regras para os Transformadores com as fases Primárias, Secundárias e Terciárias existe.
    ''' </summary>
    ''' <param name="Id_Type_Transformer">Informa código do <strong>Tipo de Transformador</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Primary">Informa código do <strong>Tipo de Fase/Conexão Primária</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Secondary">Informa código do <strong>Tipo de Fase/Conexão Secundária</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Tertiary">Informa código do <strong>Tipo de Fase/Conexão Terciária</strong></param>
    ''' <returns>True. Se encontrado, False. Não foi encontrado.</returns>
    Public Function IsValid_Rule_Phase_Tertiary_Type_Transformer(ByVal Id_Type_Transformer As Double, ByVal Id_Type_Phase_Connection_Primary As Double, ByVal Id_Type_Phase_Connection_Secondary As Double, ByVal Id_Type_Phase_Connection_Tertiary As Double) As Boolean

        Return Valid_Registry_Table("`id`", "`rule_phase_type_transformer`", "`id_type_transformer` = " + CStr(Id_Type_Transformer) + " AND " +
                                    "`id_type_phase_connection_primary` = " + CStr(Id_Type_Phase_Connection_Primary) + " AND " +
                                    "`id_type_phase_connection_secondary` = " + CStr(Id_Type_Phase_Connection_Secondary) + " AND " +
                                    "`id_type_phase_connection_tertiary` = " + CStr(Id_Type_Phase_Connection_Tertiary), Clas_Main.Integracao.BD_Falcon)

    End Function

    ''' <summary>
    ''' Obter o default das Tipo de Fases/Conexões conforme Tipo de Transformador.
    ''' </summary>
    ''' <param name="Id_Type_Transformer">Informe o ID do <strong>Tipo de Transformador</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Primary">Informe o ID do <strong>Tipo de Fase/Conexões Primária</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Secondary">Informe o ID do <strong>Tipo de Fase/Conexões Secundária</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Tertiary">Informe o ID do <strong>Tipo de Fase/Conexões Terciária</strong></param>
    Public Sub Get_Rule_Phase_Type_Transformer_Default(ByVal Id_Type_Transformer As Double, _
                                                   ByRef Id_Type_Phase_Connection_Primary As Double, _
                                                   ByRef Id_Type_Phase_Connection_Secondary As Double, _
                                                   ByRef Id_Type_Phase_Connection_Tertiary As Double)

        ' Every exception here is swallowed. A failure part-way can leave some outputs updated and
        ' others still holding the caller's values, so callers should preset all three.
        Try

            ' Only rows flagged `vl_default` = 1 are read. The three phase ids come back as one
            ' comma-joined string. For example "2,5,0" splits into primary 2, secondary 5 and
            ' tertiary 0.
            Dim Itens() As String = Split(Get_Values_Field_Table("CONCAT(`id_type_phase_connection_primary`,',',`id_type_phase_connection_secondary`,',',`id_type_phase_connection_tertiary`)", "`rule_phase_type_transformer`", "`id_type_transformer` = " + CStr(Id_Type_Transformer) + " AND `vl_default` = 1", "0,0,0", Clas_Main.Integracao.BD_Falcon, False, ",", "", True), ",")
            ' GetUpperBound(0) > 0 means at least two items were split out. With a single item the
            ' ByRef outputs keep whatever values the caller passed in.
            If Itens.GetUpperBound(0) > 0 Then
                ' A non-numeric piece becomes 0 instead of raising. The IIf result is an Object
                ' that is converted to Double on assignment.
                Id_Type_Phase_Connection_Primary = IIf(IsNumeric(Itens(0)), Itens(0), 0)
                Id_Type_Phase_Connection_Secondary = IIf(IsNumeric(Itens(1)), Itens(1), 0)
                Id_Type_Phase_Connection_Tertiary = IIf(IsNumeric(Itens(2)), Itens(2), 0)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Formação do critério de pesquisa para Tipos de Fases/Conexões Primárias.
    ''' </summary>
    ''' <param name="Id_Type_Transformer">Informe o código do <strong>Tipo de Transformador</strong></param>
    ''' <returns>Retorna string para o critério de pesquisa</returns>
    Public Function Get_Criterion_Rule_Phase_Primary_Type_Transformer(ByVal Id_Type_Transformer As Double) As String

        Dim Results As String = Get_Values_Field_Table("`id_type_phase_connection_primary`", "`rule_phase_type_transformer`", "`id_type_transformer` = " + CStr(Id_Type_Transformer), "", Clas_Main.Integracao.BD_Falcon, False, ",", "", False)

        ' An empty lookup yields an empty criterion, not "`id` IN()", which would be invalid SQL.
        ' Rows 3 and 7 give "`id` IN(3,7)".
        Return IIf(Results.Trim.Length > 0, "`id` IN(" + Results + ")", "")

    End Function

    ''' <summary>
    ''' Formação do critério de pesquisa para Tipos de Fases/Conexões Secundárias.
    ''' </summary>
    ''' <param name="Id_Type_Transformer">Informe o código do <strong>Tipo de Transformador</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Primary">Informe o código do <strong>Tipo de Fase/Conexão Primária</strong></param>
    ''' <returns>Retorna string para o critério de pesquisa</returns>
    Public Function Get_Criterion_Rule_Phase_Secondary_Type_Transformer(ByVal Id_Type_Transformer As Double, ByVal Id_Type_Phase_Connection_Primary As Double) As String

        Dim Results As String = Get_Values_Field_Table("`id_type_phase_connection_secondary`", "`rule_phase_type_transformer`", "`id_type_transformer` = " + CStr(Id_Type_Transformer) + " AND " +
                    "`id_type_phase_connection_primary` = " + CStr(Id_Type_Phase_Connection_Primary), "", Clas_Main.Integracao.BD_Falcon, False, ",", "", False)

        ' Same empty-result rule as the primary criterion. The list is narrowed by both
        ' transformer type and primary phase.
        Return IIf(Results.Trim.Length > 0, "`id` IN(" + Results + ")", "")

    End Function

    ''' <summary>
    ''' Formação do critério de pesquisa para Tipos de Fases/Conexões Terciárias.
    ''' </summary>
    ''' <param name="Id_Type_Transformer">Informe o código do <strong>Tipo de Transformador</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Primary">Informe o código do <strong>Tipo de Fase/Conexão Primária</strong></param>
    ''' <param name="Id_Type_Phase_Connection_Secondary">Informe o código do <strong>Tipo de Fase/Conexão Secundária</strong></param>
    ''' <returns>Retorna string para o critério de pesquisa</returns>
    Public Function Get_Criterion_Rule_Phase_Tertiary_Type_Transformer(ByVal Id_Type_Transformer As Double, ByVal Id_Type_Phase_Connection_Primary As Double, ByVal Id_Type_Phase_Connection_Secondary As Double) As String


        Dim Results As String = Get_Values_Field_Table("`id_type_phase_connection_tertiary`", "`rule_phase_type_transformer`", "`id_type_transformer` = " + CStr(Id_Type_Transformer) + " AND " +
                    "`id_type_phase_connection_primary` = " + CStr(Id_Type_Phase_Connection_Primary) + " AND " +
                    "`id_type_phase_connection_secondary` = " + CStr(Id_Type_Phase_Connection_Secondary), "", Clas_Main.Integracao.BD_Falcon, False, ",", "", False)

        ' Same empty-result rule. All three preceding choices must match a rule row for a tertiary
        ' id to be offered.
        Return IIf(Results.Trim.Length > 0, "`id` IN(" + Results + ")", "")

    End Function

    ''' <summary>
    ''' Verificar se o  Ponto Notável é de a acordo com as recomendações da  ANATEL.
    ''' </summary>
    ''' <param name="Region">Objeto contendo <strong>Região</strong></param>
    ''' <param name="Notable_Point">Objeto contendo <strong>Ponto Notável</strong></param>
    ''' <returns>True. Está de acordo com a recomendação, False.Não está de acordo com a recomendação.</returns>
    Public Function IsValid_Region_Notable_Point(ByVal Region As Object, ByVal Notable_Point As Object) As Boolean

        ' As in IsValid_Rule_Gru_Clas_Tar, this defaults to True. The lookup only runs when both
        ' controls are Id textboxes for the region and notable-point tables and hold positive
        ' numbers.
        Dim Results As Boolean = True

        ' Names pass through both normalisers and are lowercased, so this comparison ignores case,
        ' unlike most table-name checks in this module.
        Dim tb_curr1 As String = Normalize_Table_Name_In_Column_Name(Normalize_Table_Name(Region.Name.ToString)).ToLower
        Dim tb_curr2 As String = Normalize_Table_Name_In_Column_Name(Normalize_Table_Name(Notable_Point.Name.ToString)).ToLower

        If tb_curr1 = CO_Table_Regiao.Replace("`", "").ToLower And
            tb_curr2 = CO_Table_Ponto_Notavel.Replace("`", "").ToLower Then

            If TypeOf Region Is TextBox And TypeOf Notable_Point Is TextBox Then

                If Microsoft.VisualBasic.Left(Region.Name.ToString, CO_TextBox_Id.Length).ToLower = CO_TextBox_Id.ToLower And
                Microsoft.VisualBasic.Left(Notable_Point.Name.ToString, CO_TextBox_Id.Length).ToLower = CO_TextBox_Id.ToLower Then

                    If IsNumeric(Region.Text) And IsNumeric(Notable_Point.Text) Then

                        If CLng(Notable_Point.Text) > 0 And CLng(Region.Text) > 0 Then

                            ' Valid only when one notable-point row has this id and also belongs
                            ' to this region. A point that exists under another region fails.
                            Results = Valid_Registry_Table("`id`", CO_Table_Ponto_Notavel.Replace("`", ""), "`id` = " + CStr(CLng(Notable_Point.Text)) + " AND `" + CO_Column_Id_Regiao.Replace("`", "") + "` = " + CStr(CLng(Region.Text)), "")
                        End If

                    End If

                End If

            End If

        End If

        Return Results

    End Function

    ''' <summary>
    ''' Verificar se X e Y informado corresponde a um ponto notável de recomendação da ANATEL.
    ''' </summary>
    ''' <param name="No_X">Informe coordenada <strong>X</strong></param>
    ''' <param name="No_Y">Informe coordenada <strong>Y</strong></param>
    ''' <returns>True. Se for encontrado, False. Se não for encontrado</returns>
    Public Function IsValid_Notable_Point_XY(ByVal No_X As Double, ByVal No_Y As Double) As Boolean

        ' This is an exact equality match on both coordinates, with no tolerance. X and Y must
        ' format to the same value that is stored in `r_nox` / `r_noy`.
        Return Valid_Registry_Table("`id`", CO_Table_Ponto_Notavel.Replace("`", ""), "`r_nox` = " + Clas_Main.Set_Double_MySql(No_X) + " AND `r_noy` = " + Clas_Main.Set_Double_MySql(No_Y), "")

    End Function

#End Region

End Module
