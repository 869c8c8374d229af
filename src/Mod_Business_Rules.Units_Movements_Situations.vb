' Builds SQL filter fragments and holds the fixed numeric codes for unit, project, movement,
' asset, notable-point and transformer-equipment situations that those fragments compare against.
' Most criterion functions wrap a column constant in backticks and append a code, so a criterion
' and its code property must stay in step. The sub-table search functions read the focused
' control's name, and sometimes ids already typed in the owner form, to pick the filter for a
' lookup list. Larger criteria for network movements are assembled by joining the smaller ones
' with AND or OR, and the two warehouse validation functions send such criteria to the registry
' lookup.
Imports System.Windows.Forms
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_FormGrid
Imports Falcon_Sup.Mod_FileManipulation
Imports Falcon_Sup.Clas_Main
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Business_Rules

#Region "Regras Para Busca de Unidades Compensador Reativo"
    ''' <summary>
    ''' Returns the filter for the lookup that the focused control opens; a control whose normalized
    ''' name matches neither unit-type table yields an empty string. Form_Owner is not read here;
    ''' the parameter list matches the other search-criterion functions.
    ''' </summary>
    Public Function Get_Criterion_Un_Compensador_Reativo_Search_Sub_Tables(ByRef Form_Owner As Form, ByRef sender As Object) As String
        Dim Criterion_Field_Reference As String = String.Empty
        ' sender is typed Object, so Name is resolved late-bound at run time, and a sender without
        ' a Name member fails there.
        Dim Name_Table_Focus As String = Normalize_Table_Name(sender.Name.ToString)

        If Name_Table_Focus = CO_Table_Tipo_Unidade Then
            Criterion_Field_Reference = CO_Criterion_Tipo_Unidade_Grupo_Compensador
        ElseIf Name_Table_Focus = CO_Table_Tipo_Unidade_Seccionador Then 'CRITERIO PARA DESCRIÇÃO DE TIPO DE UNIDADE ENQUANTO SECCIONADOR
            Criterion_Field_Reference = CO_Criterion_Tipo_Unidade_Grupo_Seccionador
        End If

        ' Callers get String.Empty, never Nothing, when no table matched.
        Return Criterion_Field_Reference
    End Function

#End Region

#Region "Rúles of Unity Disconnector"
    ''' <summary>
    ''' Disconnector situation codes 1, 2 and 3 are the values that the three
    ''' Get_Criterion_Plot_Unity_Diconnector functions compare the disconnector situation column
    ''' against.
    ''' </summary>
    Public ReadOnly Property Id_Unity_Disconnector_Situation_Turn_On As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Unity_Disconnector_Situation_Turn_Off As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Unity_Disconnector_Situation_Deactive As Long
        Get
            Return 3
        End Get
    End Property
#Region "Regras de Busca de Unidades Seccionador "
    ''' <summary>
    ''' Form_Owner is not read; the signature is kept the same as the other sub-table search
    ''' functions so they can be called the same way.
    ''' </summary>
    Public Function Get_Criterion_Un_Seccionador_Search_Sub_Tables(ByRef Form_Owner As Form, ByRef sender As Object) As String
        Dim Criterion_Field_Reference As String = String.Empty
        ' Only the unit type table yields a criterion; any other focused table gives an empty
        ' string.
        Dim Name_Table_Focus As String = Normalize_Table_Name(sender.Name.ToString)

        If Name_Table_Focus = CO_Table_Tipo_Unidade Then
            Criterion_Field_Reference = CO_Criterion_Tipo_Unidade_Grupo_Seccionador
        End If

        Return Criterion_Field_Reference
    End Function
#End Region

    ''' <summary>
    ''' Any backticks already in the column constant are stripped before it is wrapped again, so a
    ''' constant written as x or as `x` both give `x` = 1 here, and 2 and 3 in the two functions
    ''' below.
    ''' </summary>
    Public Function Get_Criterion_Plot_Unity_Diconnector_Turn_On() As String
        Return "`" & CO_Column_Id_Situacao_Un_Seccionador.Replace("`", "") & "` = " & Id_Unity_Disconnector_Situation_Turn_On
    End Function

    Public Function Get_Criterion_Plot_Unity_Diconnector_Turn_Off() As String
        Return "`" & CO_Column_Id_Situacao_Un_Seccionador.Replace("`", "") & "` = " & Id_Unity_Disconnector_Situation_Turn_Off
    End Function

    Public Function Get_Criterion_Plot_Unity_Diconnector_Deactive() As String
        Return "`" & CO_Column_Id_Situacao_Un_Seccionador.Replace("`", "") & "` = " & Id_Unity_Disconnector_Situation_Deactive
    End Function
#End Region

#Region "Regras Para Unidades Transformador"
    ''' <summary>
    ''' Transformer unit situation codes; 1 and 2 are also combined by
    ''' Get_Criterion_Plot_Unity_Transformer_Turn_OnOff.
    ''' </summary>
    Public ReadOnly Property Id_Unity_Transformer_Situation_Turn_On As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Unity_Transformer_Situation_Turn_Off As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Unity_Transformer_Situation_Deactive As Long
        Get
            Return 3
        End Get
    End Property

#Region "Regras de Busca de Unidades Transformador"
    ''' <summary>
    ''' Picks the lookup filter for a transformer form. The unit type table gets a fixed criterion,
    ''' while the phase-connection tables get a rule built from ids already entered in the form, so
    ''' each winding's choices depend on the ones made before it. A name that matches neither
    ''' branch, or a phase table whose name has none of the three winding words, returns an empty
    ''' string.
    ''' </summary>
    Public Function Get_Criterion_Un_Transformador_Search_Sub_Tables(ByRef Form_Owner As Form, ByRef sender As Object) As String
        Dim Criterion_Field_Reference As String = String.Empty
        Dim Name_Table_Focus As String = Normalize_Table_Name(sender.Name.ToString)
        Dim Identifier_Type_Transformer As Double = 0
        Dim Identifier_Type_Connection_Phase_Primary As Double = 0
        Dim Identifier_Type_Connection_Phase_Secondary As Double = 0

        ' The unit type table needs an exact match, while the phase-connection check below only
        ' needs the normalized name to contain the table constant.
        If Name_Table_Focus = CO_Table_Tipo_Unidade Then
            Criterion_Field_Reference = CO_Criterion_Tipo_Unidade_Grupo_Transformador
        ElseIf Normalize_Table_Name(sender.Name.ToString).Contains(CO_Table_Tipo_Fase_Conexao) Then
            ' The winding is told apart by a lowercase word in the control name; primaria is
            ' tested first, so a name containing more than one of the words takes the earliest
            ' branch.
            If sender.Name.ToString.ToLower.Contains("primaria") Then
                Identifier_Type_Transformer = Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Transformador")
                Criterion_Field_Reference = Get_Criterion_Rule_Phase_Primary_Type_Transformer(Identifier_Type_Transformer)
            ElseIf sender.Name.ToString.ToLower.Contains("secundaria") Then
                ' The secondary rule also needs the primary connection chosen in the form, so the
                ' primary field should be filled before this lookup is opened.
                Identifier_Type_Transformer = Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Transformador")
                Identifier_Type_Connection_Phase_Primary = Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fase_Conexao_Primaria")
                Criterion_Field_Reference = Get_Criterion_Rule_Phase_Secondary_Type_Transformer(Identifier_Type_Transformer, Identifier_Type_Connection_Phase_Primary)
            ElseIf sender.Name.ToString.ToLower.Contains("terciaria") Then
                ' The tertiary rule uses the transformer type and both earlier connection ids,
                ' read from the three form fields named here.
                Identifier_Type_Transformer = Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Transformador")
                Identifier_Type_Connection_Phase_Primary = Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fase_Conexao_Primaria")
                Identifier_Type_Connection_Phase_Secondary = Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fase_Conexao_Secundaria")
                Criterion_Field_Reference = Get_Criterion_Rule_Phase_Tertiary_Type_Transformer(Identifier_Type_Transformer, _
                                                                                                 Identifier_Type_Connection_Phase_Primary, _
                                                                                                 Identifier_Type_Connection_Phase_Secondary)
            End If
        End If

        ' The result is whatever the selected rule function returned, or the empty initial value.
        Return Criterion_Field_Reference
    End Function
#End Region
#Region "Regras para Plotagem"
    ''' <summary>
    ''' Produces `column` = 1 for the transformer unit situation column; the two functions below
    ''' differ only in the code, 2 and 3.
    ''' </summary>
    Public Function Get_Criterion_Plot_Unity_Transformer_Turn_On() As String
        Return "`" & CO_Column_Id_Situacao_Un_Transformador.Replace("`", "") & "` = " & Id_Unity_Transformer_Situation_Turn_On
    End Function

    Public Function Get_Criterion_Plot_Unity_Transformer_Turn_Off() As String
        Return "`" & CO_Column_Id_Situacao_Un_Transformador.Replace("`", "") & "` = " & Id_Unity_Transformer_Situation_Turn_Off
    End Function

    Public Function Get_Criterion_Plot_Unity_Transformer_Deactive() As String
        Return "`" & CO_Column_Id_Situacao_Un_Transformador.Replace("`", "") & "` = " & Id_Unity_Transformer_Situation_Deactive
    End Function

    ''' <summary>
    ''' The parentheses keep the OR together when the result is joined to other criteria with AND;
    ''' with a column written x the result is (`x` = 1 OR `x` = 2).
    ''' </summary>
    Public Function Get_Criterion_Plot_Unity_Transformer_Turn_OnOff() As String
        Return "(" & Get_Criterion_Plot_Unity_Transformer_Turn_On() & " OR " & Get_Criterion_Plot_Unity_Transformer_Turn_Off & ")"
    End Function
#End Region

#End Region

#Region "Regra Para Formação de Geometria"
    ''' <summary>
    ''' Turns the formations linked to a geometry into an id list filter.
    ''' </summary>
    Public Function Get_Criterion_Geometry_Formation(ByVal Id_Geometry As Double) As String
        ' Reads id_formation from the rule table for rows whose id_geometry equals the argument,
        ' on the BD_Falcon connection, with the values joined by commas.
        Dim Values_Reference As String = Get_Values_Field_Table("`id_formation`", CO_Table_Rule_Geometry_Formation, "`id_geometry` = " & Id_Geometry, "", Falcon_Sup.Clas_Main.Integracao.BD_Falcon, False, ",", "", False)
        ' If the lookup returns 4,7 the criterion is `id` IN(4,7); a blank or whitespace-only
        ' result gives an empty string, so no IN() with an empty list is produced.
        Return IIf(Values_Reference.Trim.Length > 0, "`id` IN(" & Values_Reference & ")", "")
    End Function
#End Region

#Region "Regras para Segmento de Condutor"
    ''' <summary>
    ''' Only the conductor formation lookup gets a filter, built from the geometry id held in the
    ''' form; any other focused table yields an empty string.
    ''' </summary>
    Public Function Get_Criterion_Segmento_Condutor_Search_Sub_Table(ByRef Form_Owner As Form, ByRef sender As Object) As String
        Dim Criterion_Segmento_Condutor As String = String.Empty
        Dim Name_Table_Focus As String = Normalize_Table_Name(sender.Name.ToString).ToLower
        Dim Geometria_Id_Geometry As Long

        ' Both sides are lowercased and the constant has its backticks removed, so the comparison
        ' ignores case and quoting.
        If Name_Table_Focus = CO_Table_Condutor_Formacao.Replace("`", "").ToLower Then
            Geometria_Id_Geometry = Get_Value_Field_Id(Form_Owner, "Txt_Id_Condutor_Geometria")
            Criterion_Segmento_Condutor = Get_Criterion_Geometry_Formation(Geometria_Id_Geometry)
        End If

        Return Criterion_Segmento_Condutor
    End Function

#End Region

#Region "Regras para Tipo de Conexão de Fase"
    ''' <summary>
    ''' A fixed fragment that keeps phase connection types whose neutro column is 0.
    ''' </summary>
    Public Function Get_Criterion_Type_Phase_Connection_Not_Neutral() As String
        Return "`neutro` = 0"
    End Function
#End Region

#Region "Regras Para Movimentos de Projeto"
#Region "Regras Para Items de Movimentos de Projeto"
    'Regras de Imobilização
    Public ReadOnly Property Id_Type_Prj_Movt_Iten_Immobilization As Long
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Project movement item types: code 1 for immobilization, code 2 for deactivation.
    ''' </summary>
    Public ReadOnly Property Id_Type_Prj_Movt_Iten_Deactivation As Long
        Get
            Return 2
        End Get
    End Property
#End Region

#End Region

#Region "Regras para Movimentações de Pontos notáveis"

    ''' <summary>
    ''' Notable-point movement type codes; Get_Criterion_Id_Type_Patrimony_In_Type_Pnt_Moviment and
    ''' the Dmv functions further down branch on these values.
    ''' </summary>
    Public ReadOnly Property Id_Type_Pnt_Moviment_Emergency As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Type_Pnt_Moviment_Construction As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Type_Pnt_Moviment_Project As Long
        Get
            Return 3
        End Get
    End Property

#End Region

#Region "Regras para Moviementações de Unidades Consumidoras"
    ''' <summary>
    ''' Consumer unit movement type codes, numbered 1 through 5.
    ''' </summary>
    Public ReadOnly Property Id_Type_Unc_Moviment_New_Connection As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Type_Unc_Moviment_Turn_Off_Request As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Type_Unc_Moviment_Contract_Termination As Long
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property Id_Type_Unc_Moviment_Technical_Deficiency As Long
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property Id_Type_Unc_Moviment_Default_Measuring As Long
        Get
            Return 5
        End Get
    End Property
#End Region

#Region "Regras Para Tipo das Tensões de Grupo"
    ''' <summary>
    ''' Group voltage type codes: 1 high, 2 medium, 3 lower.
    ''' </summary>
    Public ReadOnly Property Id_Type_Group_Voltage_High As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Type_Group_Voltage_Medium As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Type_Group_Voltage_Lower As Long
        Get
            Return 3
        End Get
    End Property

#End Region

#Region "Regras Para Registros de Unidade Regional"
    ''' <summary>
    ''' Wraps the region id column in backticks and appends the id unquoted, as with the other
    ''' numeric criteria in this module.
    ''' </summary>
    Public Function Get_Criterion_Region(ByVal Id As Double) As String
        Return "`" & CO_Column_Id_Regiao.Replace("`", "") & "` = " & Id
    End Function

#End Region

#Region "Regras Para Tabela de Materiais Almoxarifado"
    ''' <summary>
    ''' Three variants that differ only in the material column compared: the material itself, its
    ''' phase material or its neutral material.
    ''' </summary>
    Public Function Get_Criterion_Id_Material_Warehouse(ByVal Id As Double) As String
        Return "`" & CO_Column_Id_Material_Almox.Replace("`", "") & "` = " & Id
    End Function

    Public Function Get_Criterion_Id_Material_Warehouse_Phase(ByVal Id As Double) As String
        Return "`" & CO_Column_Id_Material_Almox_Fase.Replace("`", "") & "` = " & Id
    End Function

    Public Function Get_Criterion_Id_Material_Warehouse_Neutral(ByVal Id As Double) As String
        Return "`" & CO_Column_Id_Material_Almox_Neutro.Replace("`", "") & "` = " & Id
    End Function
#End Region

#Region "Regras para laudo_det de Almoxarifado"
    ''' <summary>
    ''' Matches a report header id in the id column; IsValid_Id_Material_Report pairs it with the
    ''' material criterion below.
    ''' </summary>
    Public Function Get_Criterion_Report_Details_Warehouse(ByVal Id As Double) As String
        Return "`id` = " & Id
    End Function

    Public Function Get_Criterion_Report_Details_Id_Material_Warehouse(ByVal Id As Double) As String
        Return "`id_material_origem` = " & Id
    End Function
#End Region

#Region "Regras para saida_det de Almoxarifado"
    ''' <summary>
    ''' Criteria for output detail rows, used together by IsValid_Id_Material_Out.
    ''' </summary>
    Public Function Get_Criterion_Out_Details_Warehouse(ByVal Id As Double) As String
        Return "`id_saida` = " & Id
    End Function

    Public Function Get_Criterion_Out_Details_Id_Material_Warehouse(ByVal Id As Double) As String
        Return "`id_material` = " & Id
    End Function
#End Region

#Region "Função de checagem de ´Id´ para Tabela de Laudo"
    ''' <summary>
    ''' Looks in laudo_det on the warehouse connection for a row with this report id and this source
    ''' material, joined by AND, and returns the Boolean from Valid_Registry_Table unchanged.
    ''' </summary>
    Public Function IsValid_Id_Material_Report(ByVal Id_Report As Double, ByVal Id_Material As Double) As Boolean
        Return Valid_Registry_Table("`id_material_origem`", "`laudo_det`", _
                                    Get_Criterion_Report_Details_Warehouse(Id_Report) & " AND " & _
                                    Get_Criterion_Report_Details_Id_Material_Warehouse(Id_Material), Falcon_Sup.Clas_Main.Integracao.BD_Almox)

    End Function
#End Region

#Region "Função de checagem de ´Id´ para Tabela de Saída"
    ''' <summary>
    ''' Same check against saida_det, matching the output id and the material id on the warehouse
    ''' connection.
    ''' </summary>
    Public Function IsValid_Id_Material_Out(ByVal Id_Out As Double, ByVal Id_Material As Double) As Boolean
        Return Valid_Registry_Table("`id_material`", "`saida_det`", _
                                    Get_Criterion_Out_Details_Warehouse(Id_Out) & " AND " & _
                                    Get_Criterion_Out_Details_Id_Material_Warehouse(Id_Material), Falcon_Sup.Clas_Main.Integracao.BD_Almox)

    End Function
#End Region

#Region "Regras para  Projetos (Obra)"
    'Situação Incluida
    Public ReadOnly Property Id_Project_Situation_Include As Long
        Get
            ' Project situation codes run from 1 to 10 in the order of the Portuguese labels above
            ' each property.
            Return 1
        End Get
    End Property

    'Situação Em Análise
    Public ReadOnly Property Id_Project_Situation_In_Analysis As Long
        Get
            Return 2
        End Get
    End Property

    'Situação Analise Concluída
    Public ReadOnly Property Id_Project_Situation_Analysis_Completed As Long
        Get
            Return 3
        End Get
    End Property

    'Situação Aprovado
    Public ReadOnly Property Id_Project_Situation_Approved As Long
        Get
            Return 4
        End Get
    End Property

    'Situação Com Pendência
    Public ReadOnly Property Id_Project_Situation_With_Pending As Long
        Get
            Return 5
        End Get
    End Property

    'Situação Pendência Concluída
    Public ReadOnly Property Id_Project_Situation_Pending_Completed As Long
        Get
            Return 6
        End Get
    End Property

    'Situação Em Execução
    Public ReadOnly Property Id_Project_Situation_In_Execution As Long
        Get
            Return 7
        End Get
    End Property

    'Situação Reprovado
    Public ReadOnly Property Id_Project_Situation_Disapproved As Long
        Get
            Return 8
        End Get
    End Property

    'Situação Cancelado
    Public ReadOnly Property Id_Project_Situation_Canceled As Long
        Get
            Return 9
        End Get
    End Property

    'Situação Concluído
    Public ReadOnly Property Id_Project_Situation_Completed As Long
        Get
            Return 10
        End Get
    End Property
#End Region

#Region "Critério para Filtros de Movimentações de Redes"
    ''' <summary>
    ''' Builds a range filter on dt_movimento that covers both whole days given.
    ''' </summary>
    Public Function Get_Criterion_Period_Dmv(ByVal Date_Start As Date, ByVal Date_Finish As Date) As String
        ' Only the date parts are kept, and the times are set to 00:00:00 and 23:59:59 before
        ' formatting. BETWEEN is inclusive, so a start and finish on the same day select every
        ' movement of that day.
        Return "`dt_movimento` BETWEEN '" & Set_Date_MySql(CDate(Date_Start.Date & " 00:00:00"), True) & "' AND '" & Set_Date_MySql(CDate(Date_Finish.Date & " 23:59:59"), True) & "'"
    End Function
#End Region

#Region "Regras para Movimentações de Redes (Def,Func.. etc)"
    ''' <summary>
    ''' Network movement situation codes 1 through 4, for included, reversed, disapproved and
    ''' cancelled.
    ''' </summary>
    Public ReadOnly Property Id_Type_Movement_Situation_Include As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Type_Movement_Situation_Reverse As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Type_Movement_Situation_Disapprove As Long
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property Id_Type_Movement_Situation_Cancel As Long
        Get
            Return 4
        End Get
    End Property

#End Region

#Region "Critérios de Ordem de Serviço"
    ''' <summary>
    ''' Filter on the service order sequence column for one id.
    ''' </summary>
    Public Function Get_Criterion_Order_Of_Service(ByVal Id As Double) As String
        Return "`" & CO_Column_Id_Seq_Fatd.Replace("`", "") & "` = " & Id
    End Function

    'Critério para Filtro Padrão de Ordem de Serviço
    Public Function Get_Criterion_Default_OrderService_Commercial_Open(ByVal Alias_Value As String) As String
        ' An alias such as os prefixes every column as os_, giving `os_uc_nova_ligacao` = 0 AND
        ' `os_status` = 'Incluída' AND `os_status_sub` IS NULL; a blank or whitespace-only alias
        ' leaves the column names without a prefix.
        Return "`" & IIf(Alias_Value.Trim.Length > 0, Alias_Value.Replace("`", "") & "_", "") & "uc_nova_ligacao` = 0 " & _
                "AND `" & IIf(Alias_Value.Trim.Length > 0, Alias_Value.Replace("`", "") & "_", "") & "status` = 'Incluída' " & _
                "AND `" & IIf(Alias_Value.Trim.Length > 0, Alias_Value.Replace("`", "") & "_", "") & "status_sub` IS NULL"
    End Function
#End Region

#Region "Regras para Validação de Ordens de Serviço"
    ''' <summary>
    ''' Cláusula que efetua validação se a Ordem é concluída/aprovada
    ''' </summary>
    Public Function IsValid_Service_Ordem_Status_LinkCenter(ByVal Status As String, ByVal Status_Sub As String) As Boolean
        ' And evaluates both sides, so both strings are trimmed and neither may be Nothing; the
        ' result is True only for the exact texts Concluída and Aprovada after trimming.
        Return Status.Trim = "Concluída" And Status_Sub.Trim = "Aprovada"
    End Function
#End Region

#Region "Regras para Patrimônio"
    ''' <summary>
    ''' Maps a notable-point movement type to an asset type code.
    ''' </summary>
    Public Function Get_Criterion_Id_Type_Patrimony_In_Type_Pnt_Moviment(ByVal Id_Type_Moviment As Double) As Double
        Dim Id_reference_Type_Patrimony As Double = 0

        ' Id_Type_Moviment is a Double compared with the Long codes, so 1.0 matches code 1.
        Select Case Id_Type_Moviment
            'Emergência
            Case Id_Type_Pnt_Moviment_Emergency
                Id_reference_Type_Patrimony = 2
                'Construção e Projeto
            Case Id_Type_Pnt_Moviment_Construction, Id_Type_Pnt_Moviment_Project
                Id_reference_Type_Patrimony = 3
            ' Any other value, including 0 or an unknown type, maps to asset type 1.
            Case Else
                Id_reference_Type_Patrimony = 1

        End Select

        Return Id_reference_Type_Patrimony
    End Function

    ''' <summary>
    ''' Filter on the asset type column for the given id.
    ''' </summary>
    Public Function Get_Criterion_Id_Patrimony_In_Id_Type_Patrimony(ByVal Id As Double) As String
        Return "`" & CO_Column_Id_Tipo_Patrimonio.Replace("`", "") & "` = " & Id
    End Function

    ''' <summary>
    ''' Keeps records whose own period falls inside the window: dt_inicio on or after the start day
    ''' at midnight and dt_termino on or before the finish day at 23:59:59. Records that only
    ''' overlap the window are not selected.
    ''' </summary>
    Public Function Get_Criterion_Period_Pat(ByVal Date_Start As Date, ByVal Date_Finish As Date) As String
        Return "`dt_inicio` >= '" & Set_Date_MySql(CDate(Date_Start.Date & " 00:00:00"), True) & "' AND `dt_termino` <= '" & Set_Date_MySql(CDate(Date_Finish.Date & " 23:59:59"), True) & "'"
    End Function
    ''' <summary>
    ''' Single-date overload: the window bounds come from Get_Period_Between_Dates rather than from
    ''' fixed times.
    ''' </summary>
    Public Function Get_Criterion_Period_Pat(ByVal Date_Value As Date) As String
        Dim Date_Aux_15 As Date = Date_Value
        Dim Date_Aux_30 As Date = Date_Value
        ' Both variables start as the given date, and the query below uses whatever values they
        ' hold after this call.
        Get_Period_Between_Dates(Date_Aux_15, Date_Aux_30)

        ' Unlike the two-date overload, no time of day is forced here; the bounds are formatted as
        ' returned.
        Return "`dt_inicio` >= '" & Set_Date_MySql(Date_Aux_15, True) & "' AND `dt_termino` <= '" & Set_Date_MySql(Date_Aux_30, True) & "'"
    End Function

    Public Function Get_Criterion_Patrimony(ByVal Id As Double) As String
        Return "`" & CO_Column_Id_Pat.Replace("`", "") & "` = " & Id
    End Function

    ''' <summary>
    ''' Text criterion: the value goes through Set_String_MySql and is wrapped in single quotes,
    ''' unlike the numeric criteria that append the id bare.
    ''' </summary>
    Public Function Get_Criterion_Pat_Model(ByVal Value As String) As String
        Return "`" & CO_Column_Pat_Modelo_Ordem.Replace("`", "") & "` = '" & Set_String_MySql(Value, True) & "'"
    End Function
#End Region

#Region "Regras para Situação de Pontos Notáveis"
    'Instalado
    Public ReadOnly Property Id_Notable_Point_Situation_Installed As Long
        Get
            ' Notable-point situation codes 1 to 5; Get_Id_Situation_Notable_Point_Dmv returns 4
            ' or 5 from this set.
            Return 1
        End Get
    End Property

    'Retirado
    Public ReadOnly Property Id_Notable_Point_Situation_Retired As Long
        Get
            Return 2
        End Get
    End Property

    'Desativado
    Public ReadOnly Property Id_Notable_Point_Situation_Deactive As Long
        Get
            Return 3
        End Get
    End Property

    'Construção
    Public ReadOnly Property Id_Notable_Point_Situation_Construction As Long
        Get
            Return 4
        End Get
    End Property

    'Projeto
    Public ReadOnly Property Id_Notable_Point_Situation_Project As Long
        Get
            Return 5
        End Get
    End Property

#Region "Regras para Plotagens"
    ''' <summary>
    ''' Each function below compares the notable-point situation column with one of the codes above,
    ''' from 1 for installed to 5 for project.
    ''' </summary>
    Public Function Get_Criterion_Plot_Notable_Point_Situation_Installed() As String
        Return "`" & CO_Column_Id_Situacao_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Situation_Installed
    End Function

    Public Function Get_Criterion_Plot_Notable_Point_Situation_Retired() As String
        Return "`" & CO_Column_Id_Situacao_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Situation_Retired
    End Function

    Public Function Get_Criterion_Plot_Notable_Point_Situation_Deactive() As String
        Return "`" & CO_Column_Id_Situacao_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Situation_Deactive
    End Function

    Public Function Get_Criterion_Plot_Notable_Point_Situation_Construction() As String
        Return "`" & CO_Column_Id_Situacao_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Situation_Construction
    End Function

    Public Function Get_Criterion_Plot_Notable_Point_Situation_Project() As String
        Return "`" & CO_Column_Id_Situacao_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Situation_Project
    End Function

    ''' <summary>
    ''' Parenthesized OR of installed and construction, so it stays a single condition inside a
    ''' larger AND.
    ''' </summary>
    Public Function Get_Criterion_Plot_Notabble_Point_Situation_Installed_Construction() As String
        Return "(" & Get_Criterion_Plot_Notable_Point_Situation_Installed() & " OR " & Get_Criterion_Plot_Notable_Point_Situation_Construction() & ")"
    End Function

#End Region

#End Region

#Region "Regras para Movimentos de Redes"
    ''' <summary>
    ''' A project movement (type 3) filters on project situation 5; every other type, for example
    ''' emergency 1, filters on construction situation 4. Get_Id_Situation_Notable_Point_Dmv must
    ''' keep the same mapping.
    ''' </summary>
    Public Function Get_Criterion_Notable_Point_Situation_Dmv(ByVal Id_Type_Pnt_Movement As Long) As String
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                'Projeto
                Return Get_Criterion_Plot_Notable_Point_Situation_Project()
            Case Else
                'Função e Desfunção
                Return Get_Criterion_Plot_Notable_Point_Situation_Construction()

        End Select
    End Function
    ''' <summary>
    ''' Returns the code that matches the criterion above: 5 for a project movement, 4 for any other
    ''' type.
    ''' </summary>
    Public Function Get_Id_Situation_Notable_Point_Dmv(ByVal Id_Type_Pnt_Movement As Long) As Long
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                'Projeto
                Return Id_Notable_Point_Situation_Project
            Case Else
                'Função e Desfunção
                Return Id_Notable_Point_Situation_Construction

        End Select
    End Function
#End Region

#Region "Regras Para Equipamentos de Transformadores"

#Region "Regras para Situação"
    'Reserva
    Public ReadOnly Property Id_Eq_Transformer_Situation_In_Reserve As Long
        Get
            ' Equipment situation codes 1 to 4, compared with the equipment situation column by
            ' the functions of the Situação region.
            Return 1
        End Get
    End Property

    'Rede
    Public ReadOnly Property Id_Eq_Transformer_Situation_In_Network As Long
        Get
            Return 2
        End Get
    End Property

    'Reparo
    Public ReadOnly Property Id_Eq_Transformer_Situation_In_Repair As Long
        Get
            Return 3
        End Get
    End Property

    'Liquidada
    Public ReadOnly Property Id_Eq_Transformer_Situation_In_Liquidated As Long
        Get
            Return 4
        End Get
    End Property

#End Region

#Region "Regras de Posição"
    'Almoxarifado
    Public ReadOnly Property Id_Eq_Transformer_Position_Warehouse As Long
        Get
            ' Equipment position codes 1 to 11, compared with the equipment position column by the
            ' functions of the Posição region.
            Return 1
        End Get
    End Property

    'Antevisão de Instalação
    Public ReadOnly Property Id_Eq_Transformer_Position_Installation_Preview As Long
        Get
            Return 2
        End Get
    End Property

    'Rede (Da Empresa)
    Public ReadOnly Property Id_Eq_Transformer_Position_Network_Company As Long
        Get
            Return 3
        End Get
    End Property

    'Rede (Própria)
    Public ReadOnly Property Id_Eq_Transformer_Position_Network_Private As Long
        Get
            Return 4
        End Get
    End Property

    'Empréstimo aos outros (1) Agentes de Distribuição
    Public ReadOnly Property Id_Eq_Transformer_Position_Borrowed_Other_Agents As Long
        Get
            Return 5
        End Get
    End Property

    'Empréstimo aos outros (2) Consumidores
    Public ReadOnly Property Id_Eq_Transformer_Position_Borrowed_Consumer As Long
        Get
            Return 6
        End Get
    End Property

    'Reparo executado na Regional
    Public ReadOnly Property Id_Eq_Transformer_Position_Repair_In_Region As Long
        Get
            Return 7
        End Get
    End Property

    'Reparo executado no Centro de Manutenção
    Public ReadOnly Property Id_Eq_Transformer_Position_Repair_Maintenance_Center As Long
        Get
            Return 8
        End Get
    End Property

    'Reparo executado por terceiros
    Public ReadOnly Property Id_Eq_Transformer_Position_Repair_Contractor As Long
        Get
            Return 9
        End Get
    End Property

    'Sucateado
    Public ReadOnly Property Id_Eq_Transformer_Position_Scrap As Long
        Get
            Return 10
        End Get
    End Property

    'Furtado
    Public ReadOnly Property Id_Eq_Transformer_Position_Theft As Long
        Get
            Return 11
        End Get
    End Property

#End Region

#Region "Regras de Tipo"

#Region "Situação"
    'Reserva
    Public Function Get_Criterion_Eq_Transformer_Situation_In_Reserve() As String
        ' Each situation criterion compares the equipment situation column with one code, from 1
        ' for reserve to 4 for liquidated.
        Return "`" & CO_Column_Id_Situacao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Situation_In_Reserve
    End Function

    'Rede
    Public Function Get_Criterion_Eq_Transformer_Situation_In_Network() As String
        Return "`" & CO_Column_Id_Situacao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Situation_In_Network
    End Function

    'Reparo
    Public Function Get_Criterion_Eq_Transformer_Situation_In_Repair() As String
        Return "`" & CO_Column_Id_Situacao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Situation_In_Repair
    End Function

    'Liquidada
    Public Function Get_Criterion_Eq_Transformer_Situation_In_Liquidated() As String
        Return "`" & CO_Column_Id_Situacao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Situation_In_Liquidated
    End Function
#End Region

#Region "Posição"
    'Almoxarifado
    Public Function Get_Criterion_Eq_Transformer_Position_Warehouse() As String
        ' Each position criterion compares the equipment position column with one code, from 1 for
        ' warehouse to 11 for theft.
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Warehouse
    End Function

    'Antevisão de Instalação
    Public Function Get_Criterion_Eq_Transformer_Position_Installation_Preview() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Installation_Preview
    End Function

    'Rede (Da Empresa)
    Public Function Get_Criterion_Eq_Transformer_Position_Network_Company() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Network_Company
    End Function

    'Rede (Própria)
    Public Function Get_Criterion_Eq_Transformer_Position_Network_Private() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Network_Private
    End Function

    'Empréstimo aos outros (1) Agentes de Distribuição
    Public Function Get_Criterion_Eq_Transformer_Position_Borrowed_Other_Agents() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Borrowed_Other_Agents
    End Function

    'Empréstimo aos outros (2) Consumidores
    Public Function Get_Criterion_Eq_Transformer_Position_Borrowed_Consumer() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Borrowed_Consumer
    End Function

    'Reparo executado na Regional
    Public Function Get_Criterion_Eq_Transformer_Position_Repair_In_Region() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Repair_In_Region
    End Function

    'Reparo executado no Centro de Manutenção
    Public Function Get_Criterion_Eq_Transformer_Position_Repair_Maintenance_Center() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Repair_Maintenance_Center
    End Function

    'Reparo executado por terceiros
    Public Function Get_Criterion_Eq_Transformer_Position_Repair_Contractor() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Repair_Contractor
    End Function

    'Sucateado
    Public Function Get_Criterion_Eq_Transformer_Position_Scrap() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Scrap
    End Function

    'Furtado
    Public Function Get_Criterion_Eq_Transformer_Position_Theft() As String
        Return "`" & CO_Column_Id_Posicao_Eq_Transformador.Replace("`", "") & "` = " & Id_Eq_Transformer_Position_Theft
    End Function
#End Region
#End Region

#Region "Regras para Movimentos de Redes"
    'Regras para efetivação de movimentações de redes
    Public Function Get_Criterion_Eq_Transformer_Situation_Position_In_Curse_Dmv(ByVal Id_Type_Pnt_Movement As Long) As String
        ' Equipment still in progress for a movement is always in reserve; the position that goes
        ' with it depends on the movement type.
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                'Projeto
                Return Get_Criterion_Eq_Transformer_Situation_In_Reserve() & " AND " & Get_Criterion_Eq_Transformer_Position_Installation_Preview()
            ' Any movement type other than project, including unknown codes, requires reserve
            ' situation with warehouse position.
            Case Else
                'Função e Desfunção
                Return Get_Criterion_Eq_Transformer_Situation_In_Reserve() & " AND " & Get_Criterion_Eq_Transformer_Position_Warehouse()

        End Select
    End Function
    ''' <summary>
    ''' Installed equipment is matched as network situation 2 AND company network position 3.
    ''' </summary>
    Public Function Get_Criterion_Eq_Transformer_Situation_Position_Installed_Dmv() As String
        Return Get_Criterion_Eq_Transformer_Situation_In_Network() & " AND " & Get_Criterion_Eq_Transformer_Position_Network_Company()
    End Function
#End Region

#End Region

End Module
