Imports Falcon_Sup
Imports System.Windows.Forms

Partial Public Module Mod_Business_Rules

#Region "Transformador"
    ''' <summary>
    ''' Obtem o id de situação a ser atribuido para o estado dinâmico da A.T.
    ''' </summary>
    ''' <param name="Id_Type_Pnt_Movement">id de movimento</param>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public Function Get_Id_Situation_Eq_Transformer_Dmv(ByVal Id_Type_Pnt_Movement As Long) As Long
        ' Both branches return the same situation. Only the position differs by movement type.
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Id_Eq_Transformer_Situation_In_Reserve
            Case Else
                Return Id_Eq_Transformer_Situation_In_Reserve
        End Select
    End Function

    ''' <summary>
    ''' Obtem o id de posição a ser atribuido para o estado dinâmico da A.T.
    ''' </summary>
    ''' <param name="Id_Type_Pnt_Movement">id de movimento</param>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public Function Get_Id_Position_Eq_Transformer_Dmv(ByVal Id_Type_Pnt_Movement As Long) As Long
        ' Project movements place the transformer at "installation preview". Every other movement
        ' type, including unknown ids, places it in the warehouse.
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Id_Eq_Transformer_Position_Installation_Preview
            Case Else
                Return Id_Eq_Transformer_Position_Warehouse
        End Select
    End Function

    ''' <summary>
    ''' Obtem o criterio de pesquisa com o id da fase referente a conexão primária, secundária e/ou terciária
    ''' de acordo com o id do tipo de subestação
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Get_Criterion_Eq_Transformador_Search_Sub_Tables(ByRef Form_Owner As Form, ByRef sender As Object) As String
        Dim _String As String = String.Empty
        Dim _Id_Type_Transformador As Double = 0
        Dim _Id_Phase_Connection_High_Voltage As Double = 0
        Dim _Id_Phase_Connection_Low_Voltage As Double = 0

        ' The sender's name decides the branch: it must contain the phase-connection table name
        ' and then "primaria", "secundaria" or "terciaria" in any case. A name with none of these
        ' returns an empty criterion.
        If (Normalize_Table_Name(sender.Name.ToString).Contains(Clas_Objetos.CO_Table_Tipo_Fase_Conexao)) Then
            If (sender.Name.ToString.ToLower.Contains("primaria")) Then
                ' Field values are read from the owning form by control name, so renaming
                ' "Txt_Id_Tipo_Transformador" on the form changes this lookup.
                _Id_Type_Transformador = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Transformador")
                _String = Get_Criterion_Rule_Phase_Primary_Type_Transformer(_Id_Type_Transformador)
            ElseIf (sender.Name.ToString.ToLower.Contains("secundaria")) Then
                _Id_Type_Transformador = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Transformador")
                _Id_Phase_Connection_High_Voltage = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fase_Conexao_Primaria")
                _String = Get_Criterion_Rule_Phase_Secondary_Type_Transformer(_Id_Type_Transformador, _Id_Phase_Connection_High_Voltage)
            ElseIf (sender.Name.ToString.ToLower.Contains("terciaria")) Then
                _Id_Type_Transformador = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Transformador")
                _Id_Phase_Connection_High_Voltage = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fase_Conexao_Primaria")
                _Id_Phase_Connection_Low_Voltage = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Tipo_Fase_Conexao_Secundaria")
                _String = Get_Criterion_Rule_Phase_Tertiary_Type_Transformer(_Id_Type_Transformador, _Id_Phase_Connection_High_Voltage, _Id_Phase_Connection_Low_Voltage)
            End If
        End If

        Return _String
    End Function

    ''' <summary>
    ''' True when another transformer row has the same serial number and manufacturer. The row's own
    ''' id is excluded, so editing a record does not collide with itself.
    ''' </summary>
    Public Function IsValid_Eq_Transformador_Nr_Serie_Exists(ByVal Id As Double, ByVal Nr_Serie As String, ByVal Id_Fabricator As Double) As Boolean
        Dim _Result As Boolean = False

        ' The table name has its backticks stripped so that "_dlo" can be appended. "LIMIT 0, 1"
        ' is part of the criterion, so the query stops at the first match.
        _Result = Valid_Registry_Table("id", Clas_Objetos.CO_Table_Eq_Transformador.Replace("`", "") + "_dlo", _
                                       "`id` <> " + CStr(Id) + " AND `nr_serie` = '" + Clas_Main.Set_String_MySql(Nr_Serie, False) + "' AND " + Clas_Objetos.CO_Column_Id_Fabricante.Replace("`", "") + " = " + CStr(Id_Fabricator) + " LIMIT 0, 1", _
                                       Clas_Main.Integracao.BD_Falcon)

        Return _Result
    End Function
#End Region

#Region "Seccionador"
    'Status identificados em todo o sistema dos equipamentos eletricos de distribuição
    ''' <summary>
    ''' Obtem o id de situação "Estoque"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Situation_In_Reserve() As Long
        Get
            ' Situation ids and position ids are separate sequences that both start at 1, so the
            ' same number means different things in the two columns. These values have to match
            ' the rows of the lookup tables.
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de situação "Na Rede"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Situation_In_Network() As Long
        Get
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de situação "Em Reparo"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Situation_In_Repair() As Long
        Get
            Return 3
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de situação "Liquidado"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Situation_In_Liquidated() As Long
        Get
            Return 4
        End Get
    End Property

    'Posições identificadas em todo o sistema dos equipamentos eletricos de distribuição
    ''' <summary>
    ''' Obtem o id de posição "Almoxarifado"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Warehouse() As Long
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Projeto de Montagem"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Installation_Preview() As Long
        Get
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Rede da Concessionária"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Network_Company() As Long
        Get
            Return 3
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Rede da Particular"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Network_Private() As Long
        Get
            Return 4
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Emprestado: Outros Agentes"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Borrowed_Other_Agents() As Long
        Get
            Return 5
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Emprestado: Consumidor"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Borrowed_Consumer() As Long
        Get
            Return 6
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Reparo Em Região"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Repair_In_Region() As Long
        Get
            Return 7
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Centro de Manutenção"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Repair_Maintenance_Center() As Long
        Get
            Return 8
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Contrato de Terceiros"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Repair_Contractor() As Long
        Get
            Return 9
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Sucata"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Scrap() As Long
        Get
            Return 10
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de posição "Roubo/Furto"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Disconnector_Position_Theft() As Long
        Get
            Return 11
        End Get
    End Property
    ''' <summary>
    ''' The column constant has its backticks stripped and then re-added, so it works whether or not
    ''' it is stored quoted. The result looks like "`&lt;column&gt;` = 1" and can be joined with AND
    ''' or OR.
    ''' </summary>
    Public Function Get_Criterion_Eq_Disconnector_Situation_In_Reserve() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Situation_In_Reserve)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Situation_In_Network() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Situation_In_Network)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Situation_In_Repair() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Situation_In_Repair)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Situation_In_Liquidated() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Situation_In_Liquidated)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Warehouse() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Warehouse)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Installation_Preview() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Installation_Preview)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Network_Company() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Network_Company)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Network_Private() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Network_Private)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Borrowed_Other_Agents() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Borrowed_Other_Agents)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Borrowed_Consumer() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Borrowed_Consumer)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Repair_In_Region() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Repair_In_Region)
    End Function

    'Centro de Manutenção que é responsável por fazer o reparo do equipamento que está na Rede
    Public Function Get_Criterion_Eq_Disconnector_Position_Repair_Maintenance_Center() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Repair_Maintenance_Center)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Repair_Contractor() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Repair_Contractor)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Scrap() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Scrap)
    End Function

    Public Function Get_Criterion_Eq_Disconnector_Position_Theft() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Posicao_Eq_Seccionador.Replace("`", "") + "` = " + CStr(Id_Eq_Disconnector_Position_Theft)
    End Function

    ''' <summary>
    ''' Obtem a equação que pode caracteriza que o equipamento está dentro da situação dinâmica
    ''' utiliza a situção + posição
    ''' </summary>
    ''' <param name="Id_Type_Pnt_Movement">Id de movimento</param>
    ''' <returns>equação a ser implementada</returns>
    ''' <remarks></remarks>
    Public Function Get_Criterion_Eq_Disconnector_Situation_Position_In_Curse_Dmv(ByVal Id_Type_Pnt_Movement As Long) As String
        ' A project movement looks for reserve stock that is already earmarked for installation.
        ' Any other movement type looks for reserve stock in the warehouse. This mirrors
        ' Get_Id_Situation_Eq_Disconnector_Dmv and Get_Id_Position_Eq_Disconnector_Dmv, and the
        ' two have to stay in step.
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Get_Criterion_Eq_Disconnector_Situation_In_Reserve() + " AND " + Get_Criterion_Eq_Disconnector_Position_Installation_Preview()
            Case Else
                Return Get_Criterion_Eq_Disconnector_Situation_In_Reserve() + " AND " + Get_Criterion_Eq_Disconnector_Position_Warehouse()
        End Select
    End Function

    ''' <summary>
    ''' Obtem a equação que pode caracteriza que o equipamento está dentro da situação do estado dinâmico "Instalado"
    ''' utiliza a situção + posição
    ''' </summary>
    ''' <returns>equação a ser implementada</returns>
    ''' <remarks></remarks>
    Public Function Get_Criterion_Eq_Disconnector_Situation_Position_Installed_Dmv() As String
        ' "Installed" means both in network and in the company network. Equipment in a private
        ' network with situation 2 does not match.
        Return Get_Criterion_Eq_Disconnector_Situation_In_Network() + " AND " + Get_Criterion_Eq_Disconnector_Position_Network_Company()
    End Function

    ''' <summary>
    ''' Obtem o id de situação a ser atribuido para o estado dinâmico da A.T.
    ''' </summary>
    ''' <param name="Id_Type_Pnt_Movement">id de movimento</param>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public Function Get_Id_Situation_Eq_Disconnector_Dmv(ByVal Id_Type_Pnt_Movement As Long) As Long
        ' Both branches return the same situation. Only the position differs by movement type.
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Id_Eq_Disconnector_Situation_In_Reserve
            Case Else
                Return Id_Eq_Disconnector_Situation_In_Reserve
        End Select
    End Function

    ''' <summary>
    ''' Obtem o id de posição a ser atribuido para o estado dinâmico da A.T.
    ''' </summary>
    ''' <param name="Id_Type_Pnt_Movement">id de movimento</param>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public Function Get_Id_Position_Eq_Disconnector_Dmv(ByVal Id_Type_Pnt_Movement As Long) As Long
        ' Project movements give "installation preview". Every other movement type, including
        ' unknown ids, gives the warehouse.
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Id_Eq_Disconnector_Position_Installation_Preview
            Case Else
                Return Id_Eq_Disconnector_Position_Warehouse
        End Select
    End Function

    ''' <summary>
    ''' Obtem o criterio de pesquisa com o id da fase referente a conexão primária, secundária e/ou terciária 
    ''' de acordo com o id do tipo de subestação
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Get_Criterion_Eq_Disconnector_Search_Sub_Tables(ByRef Form_Owner As Form, ByRef sender As Object) As String
        Dim _String As String = String.Empty

        Return _String
    End Function
#End Region

#Region "Regulador"

    ''' <summary>
    ''' The regulator uses the same numbering as the disconnector, with situations 1 to 4 and
    ''' positions 1 to 11.
    ''' </summary>
    Public ReadOnly Property Id_Eq_Regulator_Situation_In_Reserve() As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Situation_In_Network() As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Situation_In_Repair() As Long
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Situation_In_Liquidated() As Long
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Warehouse() As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Installation_Preview() As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Network_Company() As Long
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Network_Private() As Long
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Borrowed_Other_Agents() As Long
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Borrowed_Consumer() As Long
        Get
            Return 6
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Repair_In_Region() As Long
        Get
            Return 7
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Repair_Maintenance_Center() As Long
        Get
            Return 8
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Repair_Contractor() As Long
        Get
            Return 9
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Scrap() As Long
        Get
            Return 10
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Regulator_Position_Theft() As Long
        Get
            Return 11
        End Get
    End Property
#End Region

#Region "Compensador Reativo"

    ''' <summary>
    ''' The reactive compensator uses the same numbering as the disconnector, with situations 1 to 4
    ''' and positions 1 to 11.
    ''' </summary>
    Public ReadOnly Property Id_Eq_Compensator_Reactive_Situation_In_Reserve() As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Situation_In_Network() As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Situation_In_Repair() As Long
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Situation_In_Liquidated() As Long
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Warehouse() As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Installation_Preview() As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Network_Company() As Long
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Network_Private() As Long
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Borrowed_Other_Agents() As Long
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Borrowed_Consumer() As Long
        Get
            Return 6
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Repair_In_Region() As Long
        Get
            Return 7
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Repair_Maintenance_Center() As Long
        Get
            Return 8
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Repair_Contractor() As Long
        Get
            Return 9
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Scrap() As Long
        Get
            Return 10
        End Get
    End Property

    Public ReadOnly Property Id_Eq_Compensator_Reactive_Position_Theft() As Long
        Get
            Return 11
        End Get
    End Property

#End Region

#Region "Conjunto de Medição"
    'Estados Dinâmicos
    'Instalado
    'Retirado
    'Desativado
    'Em Construção
    'Projeto

    ''' <summary>
    ''' Obtem o id de situação "Instalado"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Conjunct_Meterage_Situation_Installed() As Long
        Get
            ' Metering-set situations 1 to 5 are the dynamic states listed above, in that order.
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de situação "Retirado"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Conjunct_Meterage_Situation_Retired() As Long
        Get
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de situação "Desativado"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Conjunct_Meterage_Situation_Deactive() As Long
        Get
            Return 3
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de situação "Em Construção"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Conjunct_Meterage_Situation_Construction() As Long
        Get
            Return 4
        End Get
    End Property

    ''' <summary>
    ''' Obtem o id de situação "Projeto"
    ''' </summary>
    ''' <value>ID</value>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Conjunct_Meterage_Situation_Project() As Long
        Get
            Return 5
        End Get
    End Property

    ''' <summary>
    ''' Metering-set positions differ from the equipment positions after 4. Here 5 is internal
    ''' consumer, 6 scrap and 7 theft, whereas for disconnectors 10 is scrap and 11 theft.
    ''' </summary>
    Public ReadOnly Property Id_Conjunct_Meterage_Position_Warehouse() As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Conjunct_Meterage_Position_Installation_Preview() As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Conjunct_Meterage_Position_Network_Company() As Long
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property Id_Conjunct_Meterage_Position_Network_Private() As Long
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property Id_Conjunct_Meterage_Position_Internal_Consumer() As Long
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property Id_Conjunct_Meterage_Position_Scrap() As Long
        Get
            Return 6
        End Get
    End Property

    Public ReadOnly Property Id_Conjunct_Meterage_Position_Theft() As Long
        Get
            Return 7
        End Get
    End Property

    Public Function Get_Criterion_Plot_Conjunct_Meterage_Situation_Installed() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Conjunto_Medicao.Replace("`", "") + "` = " + CStr(Id_Conjunct_Meterage_Situation_Installed)
    End Function

    Public Function Get_Criterion_Plot_Conjunct_Meterage_Situation_Retired() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Conjunto_Medicao.Replace("`", "") + "` = " + CStr(Id_Conjunct_Meterage_Situation_Retired)
    End Function

    Public Function Get_Criterion_Plot_Conjunct_Meterage_Situation_Deactive() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Conjunto_Medicao.Replace("`", "") + "` = " + CStr(Id_Conjunct_Meterage_Situation_Deactive)
    End Function

    Public Function Get_Criterion_Plot_Conjunct_Meterage_Situation_Construction() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Conjunto_Medicao.Replace("`", "") + "` = " + CStr(Id_Conjunct_Meterage_Situation_Construction)
    End Function

    Public Function Get_Criterion_Plot_Conjunct_Meterage_Situation_Project() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Conjunto_Medicao.Replace("`", "") + "` = " + CStr(Id_Conjunct_Meterage_Situation_Project)
    End Function

    ''' <summary>
    ''' The parentheses keep the OR together when the result is ANDed with other criteria, giving
    ''' for example "(`&lt;column&gt;` = 1 OR `&lt;column&gt;` = 4)".
    ''' </summary>
    Public Function Get_Criterion_Plot_Conjunct_Meterage_Situation_Installed_Construction() As String
        Return "(" + Get_Criterion_Plot_Conjunct_Meterage_Situation_Installed() + " OR " + Get_Criterion_Plot_Conjunct_Meterage_Situation_Construction() + ")"
    End Function

    ''' <summary>
    ''' Obtem o id de situação a ser atribuido para o estado dinâmico do conjunto de medição
    ''' </summary>
    ''' <param name="Id_Type_Pnt_Movement">id de movimento</param>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public Function Get_Id_Situation_Conjunct_Meterage_Dmv(ByVal Id_Type_Pnt_Movement As Long) As Long
        ' A project movement gives situation 5, "Projeto". Any other movement type gives 4, "Em
        ' Construção".
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Id_Conjunct_Meterage_Situation_Project
            Case Else
                Return Id_Conjunct_Meterage_Situation_Construction
        End Select
    End Function

#End Region

#Region "Equipamentos Eletrônicas Gerais"
    ''' <summary>
    ''' Retorna o ID de situação 
    ''' "Em Estoque"
    ''' </summary>
    ''' <value>Retorna o ID de situação "Em Estoque"</value>
    ''' <returns>Retorna o ID de situação "Em Estoque"</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Meterage_Situation_In_Warehouse() As Long
        Get
            ' This general-equipment sequence runs from 1 to 5 and does not line up with the
            ' metering-set situations. For example, "Instalado" is 3 here but 1 for a metering
            ' set.
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Retorna o ID de situação 
    ''' "Em Curso"
    ''' </summary>
    ''' <value>Retorna o ID de situação "Em Curso"</value>
    ''' <returns>Retorna o ID de situação "Em Curso"</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Meterage_Situation_In_Curse() As Long
        Get
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' Retorna o ID de situação 
    ''' "Instalado"
    ''' </summary>
    ''' <value>Retorna o ID de situação "Instalado"</value>
    ''' <returns>Retorna o ID de situação "Instalado"</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Meterage_Situation_Installed() As Long
        Get
            Return 3
        End Get
    End Property

    ''' <summary>
    ''' Retorna o ID de situação 
    ''' "Em Reparo"
    ''' </summary>
    ''' <value>Retorna o ID de situação "Em Reparo"</value>
    ''' <returns>Retorna o ID de situação "Em Reparo"</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Meterage_Situation_In_Repair() As Long
        Get
            Return 4
        End Get
    End Property

    ''' <summary>
    ''' Retorna o ID de situação 
    ''' "Desativado"
    ''' </summary>
    ''' <value>Retorna o ID de situação "Desativado"</value>
    ''' <returns>Retorna o ID de situação "Desativado"</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Id_Eq_Meterage_Situation_Deactive() As Long
        Get
            Return 5
        End Get
    End Property

#End Region

#Region "Medidor"

    ''' <summary>
    ''' Verifica se o medidor está vinculado a uma unidade consumidora
    ''' </summary>
    ''' <param name="Id_Meterage">id do medidor</param>
    ''' <param name="Id_Un_Consumer">id da unidade consumidora</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsValid_Meterage_Unity_Consumer(ByVal [Id_Meterage] As Long, ByVal Id_Un_Consumer As Long) As Boolean
        ' True when the consumer-unit view has a row that has this meter and this unit's id.
        Dim _Result As Boolean = False

        _Result = Count_Registry_Table(Clas_Objetos.CO_View_Un_Consumidor, "`" + Clas_Objetos.CO_Column_Id_Eq_Medidor.Replace("`", "") + "` = " + CStr(Id_Meterage) _
                                       + " AND `id` = " + CStr(Id_Un_Consumer), Clas_Main.Integracao.BD_Falcon)

        Return _Result
    End Function

    ''' <summary>
    ''' Verifica se o medidor está em uso por outra unidade consumidora
    ''' </summary>
    ''' <param name="Id_Meterage">id do medidor</param>
    ''' <param name="Id_Un_Consumer">id da unidade consumidora</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsValid_Meterage_In_Use(ByVal [Id_Meterage] As Long, ByVal [Id_Un_Consumer] As Long) As Boolean
        ' True when the meter appears on any consumer unit other than the given one.
        Dim _Result As Boolean = False

        _Result = Count_Registry_Table(Clas_Objetos.CO_View_Un_Consumidor, "`" + Clas_Objetos.CO_Column_Id_Eq_Medidor.Replace("`", "") + "` = " + CStr(Id_Meterage) _
                                       + " AND `id` <> " + CStr(Id_Un_Consumer), Clas_Main.Integracao.BD_Falcon)

        Return _Result
    End Function

    ''' <summary>
    ''' Verifica se o medidor está instalado em alguma ub
    ''' </summary>
    ''' <param name="[Id_Meterage]">id do medidor</param>
    ''' <param name="Identifier_Zone">Zona</param>
    ''' <param name="Identifier_Book">Livro</param>
    ''' <param name="Identifier_Account">Folha</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsValid_Meterage_In_Use(ByVal [Id_Meterage] As Long, ByVal [Identifier_Zone] As String, ByVal [Identifier_Book] As String, ByVal [Identifier_Account] As String) As Boolean
        Dim _Result As Boolean = False

        ' The zone, book and account are concatenated with no separator and compared against
        ' `zlc`. For example, "01" + "023" + "0456" gives '010230456'. True when the meter is on a
        ' unit whose zlc differs from that value.
        _Result = Count_Registry_Table(Clas_Objetos.CO_View_Un_Consumidor, "`" + Clas_Objetos.CO_Column_Id_Eq_Medidor.Replace("`", "") + "` = " + CStr(Id_Meterage) _
                                       + " AND `zlc` <> '" + Clas_Main.Set_String_MySql([Identifier_Zone] + [Identifier_Book] + [Identifier_Account], False) + "'", Clas_Main.Integracao.BD_Falcon)

        Return _Result
    End Function

    ''' <summary>
    ''' Verifica se o medidor está instalado em alguma ub
    ''' </summary>
    ''' <param name="Id_Meterage">id do medidor</param>
    ''' <param name="Phase_Connection">fase de conexão</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsValid_Meterege_Phase_Connection(ByVal [Id_Meterage] As Long, ByVal [Phase_Connection] As String) As Boolean
        Dim _Result As Boolean = False

        ' The meter's phase-connection code is compared for exact string equality with the
        ' argument.
        Dim _Sg_Phase_Connection As String = CStr(Get_Value_Field_Table("`sg_tipo_fase_conexao`", CStr(Clas_Objetos.CO_View_Eq_Medidor), "`id` = " + CStr(Id_Meterage), "", Clas_Main.Integracao.BD_Falcon, False, False))
        _Result = Phase_Connection = _Sg_Phase_Connection

        Return _Result
    End Function

    ''' <summary>
    ''' Verifica se a quantidade fase deferente do definido no tipo fases e pólos
    ''' </summary>
    ''' <param name="Id_Meterage">id do medidor</param>
    ''' <param name="Quantity_Phases">Quantidade de Fase</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsValid_Meterage_Quantity_Phase_In_Type_Phase_Poles(ByVal [Id_Meterage] As Long, ByVal [Quantity_Phases] As Integer) As Boolean
        Dim _Result As Boolean = True

        Dim _Id_Type_Phase_Poles As Integer = 0
        ' The phase-pole type id comes from the meter view, with 0 as the default passed to the
        ' lookup.
        _Id_Type_Phase_Poles = CInt(Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Tipo_Fases_Polos, CStr(Clas_Objetos.CO_View_Eq_Medidor), "`id` = " + CStr(Id_Meterage), 0, Clas_Main.Integracao.BD_Falcon, False, False))
        Select Case _Id_Type_Phase_Poles
            Case 1 ' Monopolar
                _Result = Quantity_Phases = 1
            Case 2 ' Bipolar
                _Result = Quantity_Phases = 2
            ' Any type id other than 1 or 2, including 0, requires three or more phases.
            Case Else ' Tripolar
                _Result = Quantity_Phases >= 3
        End Select

        Return _Result
    End Function

    ''' <summary>
    ''' Verifica se o ponto notável possui segmento de baixa tensão sem unidade de transformação
    ''' </summary>
    ''' <param name="Id_Meterage">ID do medidor</param>
    ''' <param name="Id_Notable_Point">ID do ponto</param>
    ''' <param name="Id_Type_Group_Voltage">Tipo de Grupo de Tensão mensurado em Média Tensão</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsValid_Meterage_Phase_Connection_Notable_Point(ByVal Id_Meterage As Double, ByVal Id_Notable_Point As Double, ByVal Id_Type_Group_Voltage As Long) As Boolean
        ' True when the meter's phase count can be served at the notable point. Each check below
        ' runs only if the earlier ones returned False.
        Dim _Id_Phase_Connect As Double = 0
        Dim _Quantity_Phase As Integer = 0
        Dim _Result As Boolean = False

        ' These text boxes are never shown. They carry the phase code and the transformer-unit id
        ' to IsValid_Type_Connection_Phase_Secondary_Transformer, which takes controls rather than
        ' plain values.
        Dim _Txt_Sg_Phase_Connect As New TextBox
        Dim _Txt_Id_Un_Transformador As New TextBox

        _Txt_Sg_Phase_Connect.Name = "Txt_Sg_Tipo_Fase_Conexao"
        _Txt_Id_Un_Transformador.Name = "Txt_Id_Un_Transformador"

        'Obtem o id do tipo de fase de connexao do medidor
        _Id_Phase_Connect = CDbl(Get_Value_Field_Table(Clas_Objetos.CO_Column_Id_Tipo_Fase_Conexao, CStr(Clas_Objetos.CO_View_Eq_Medidor), " `id` = " + CStr(Id_Meterage), 0, Clas_Main.Integracao.BD_Falcon, False, True))

        'Obtem a quantidade de fase de tipo fase de connexao do medidor
        _Quantity_Phase = CInt(Get_Value_Field_Table("`qt_fases`", Clas_Objetos.CO_Table_Tipo_Fase_Conexao, " `id` = " + CStr(_Id_Phase_Connect), 0, Clas_Main.Integracao.BD_Falcon, False, True))
        ' The phase-connection code is read from the same row as the phase count, so both describe
        ' the meter's phase type.
        _Txt_Sg_Phase_Connect.Text = CStr(Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Tipo_Fase_Conexao, "`id` = " + CStr(_Id_Phase_Connect), "", Clas_Main.Integracao.BD_Falcon, False, True))

        'Obtem o resultado validando se o ponto notável possui unidade transforadora
        _Result = IsValid_Notable_Point_Tranformer_Unit(Id_Notable_Point, "`qt_fases` >= " + CStr(_Quantity_Phase))

        'Verifica se o ponto notável possui unidade transformadora com a quantidade de fase
        If (_Result = False) Then
            'Verifica se é Baixa Tensão
            If (Id_Type_Group_Voltage = 3) Then
                'Verifica se não existem segmentos secundário sem quantidade mínima de fase com unidade transformadora e sem medidor
                If (_Result = False) Then
                    ' The result of the segment check is inverted. For example, a two-phase meter
                    ' builds the criterion "`qt_fases` >= 2".
                    _Result = Not IsValid_Notable_Point_Not_Segment_Low_Voltage(Id_Notable_Point, "`qt_fases` >= " + CStr(_Quantity_Phase))
                End If

                'Obtem o resultado caso ele possua algum segmento secundário sem quantidade mínimo com unidade transformadora e sem medidor
                If (_Result = False) Then
                    'Obtem se o ponto notável possui unidade transformadora
                    If (IsValid_Notable_Point_Tranformer_Unit(Id_Notable_Point, "") = True) Then
                        ' Only one unit id is read for the point. If the point has several units,
                        ' which one is used depends on the lookup.
                        _Txt_Id_Un_Transformador.Text = CStr(Get_Value_Field_Table("`id`", Clas_Objetos.CO_View_Un_Transformador, Get_Criterion_Notable_Point_Strucutre(Id_Notable_Point), 0, Clas_Main.Integracao.BD_Falcon, False, False))

                        'Obtem da conexão da unidade transformadora secundária tem fase minima
                        _Result = IsValid_Type_Connection_Phase_Secondary_Transformer(_Txt_Sg_Phase_Connect, _Txt_Id_Un_Transformador)
                    End If
                End If
            ElseIf (Id_Type_Group_Voltage = 2) Then
                'Verifica se é Média Tensão
                'Verifica se não existem segmentos secundários sem quantidade mínimo com unidade transformadora e sem medidor
                If (_Result = False) Then
                    ' The result of the segment check is inverted, in the same way as the
                    ' low-voltage branch.
                    _Result = Not IsValid_Notable_Point_Not_Segment_Medium_Voltage(Id_Notable_Point, "`qt_fases` >= " + CStr(_Quantity_Phase))
                End If
            End If
        End If

        Return _Result
    End Function

#End Region

#Region "Segmento Baixa Tensão"

    ''' <summary>
    ''' Low-voltage segment situations use the same numbers as the metering-set situations, 1 to 5.
    ''' </summary>
    Public ReadOnly Property Id_Segment_Lower_Voltage_Situation_Installed() As Long
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Id_Segment_Lower_Voltage_Situation_Retired() As Long
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Id_Segment_Lower_Voltage_Situation_Deactive() As Long
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property Id_Segment_Lower_Voltage_Situation_Construction() As Long
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property Id_Segment_Lower_Voltage_Situation_Project() As Long
        Get
            Return 5
        End Get
    End Property

    Public Function Get_Criterion_Plot_Segment_Lower_Voltage_Situation_Installed() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Segmento_Baixa_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Lower_Voltage_Situation_Installed)
    End Function

    Public Function Get_Criterion_Plot_Segment_Lower_Voltage_Situation_Retired() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Segmento_Baixa_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Lower_Voltage_Situation_Retired)
    End Function

    Public Function Get_Criterion_Plot_Segment_Lower_Voltage_Situation_Deactive() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Segmento_Baixa_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Lower_Voltage_Situation_Deactive)
    End Function

    Public Function Get_Criterion_Plot_Segment_Lower_Voltage_Situation_Construction() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Segmento_Baixa_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Lower_Voltage_Situation_Construction)
    End Function

    Public Function Get_Criterion_Plot_Segment_Lower_Voltage_Situation_Project() As String
        Return "`" + Clas_Objetos.CO_Column_Id_Situacao_Segmento_Baixa_Tensao.Replace("`", "") + "` = " + CStr(Id_Segment_Lower_Voltage_Situation_Project)
    End Function

    Public Function Get_Criterion_Segment_Lower_Voltage_Situation_Dmv(ByVal Id_Type_Pnt_Movement As Long) As String
        ' A project movement filters on situation 5. Any other movement type filters on 4. This
        ' has to stay in step with Get_Id_Situation_Segment_Lower_Voltage_Dmv.
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Get_Criterion_Plot_Segment_Lower_Voltage_Situation_Project()
            Case Else
                Return Get_Criterion_Plot_Segment_Lower_Voltage_Situation_Construction()
        End Select
    End Function

    ''' <summary>
    ''' Obtem o id de situação a ser atribuido para o estado dinâmico do segmento de baixa tensão
    ''' </summary>
    ''' <param name="Id_Type_Pnt_Movement">id de movimento</param>
    ''' <returns>Id retornado</returns>
    ''' <remarks></remarks>
    Public Function Get_Id_Situation_Segment_Lower_Voltage_Dmv(ByVal Id_Type_Pnt_Movement As Long) As Long
        ' A project movement gives situation 5, "Projeto". Any other movement type gives 4, "Em
        ' Construção".
        Select Case Id_Type_Pnt_Movement
            Case Id_Type_Pnt_Moviment_Project
                Return Id_Segment_Lower_Voltage_Situation_Project
            Case Else
                Return Id_Segment_Lower_Voltage_Situation_Construction
        End Select
    End Function

#End Region

#Region "Estrutura do Ponto Notável"
    ''' <summary>
    ''' Verifica se o ponto notável possui unidade transformadora que atenda ao critério extra
    ''' (vazio para qualquer unidade).
    ''' </summary>
    Public Function IsValid_Notable_Point_Tranformer_Unit(ByVal Id_Notable_Point As Double, ByVal Criterion As String) As Boolean
        Return Valid_Registry_Table("`id`", Clas_Objetos.CO_View_Un_Transformador, Get_Criterion_Notable_Point_Strucutre(Id_Notable_Point) & IIf(Criterion.Trim.Length > 0, " AND " & Criterion, ""), Clas_Main.Integracao.BD_Falcon)
    End Function

    ''' <summary>
    ''' Verifica se o ponto notável não possui segmento de baixa tensão que atenda ao critério
    ''' extra (vazio para qualquer segmento).
    ''' </summary>
    Public Function IsValid_Notable_Point_Not_Segment_Low_Voltage(ByVal Id_Notable_Point As Double, ByVal Criterion As String) As Boolean
        Return Not Valid_Registry_Table("`id`", Clas_Objetos.CO_View_Segmento_Baixa_Tensao, Get_Criterion_Notable_Point_Segment(Id_Notable_Point) & IIf(Criterion.Trim.Length > 0, " AND " & Criterion, ""), Clas_Main.Integracao.BD_Falcon)
    End Function

    ''' <summary>
    ''' Verifica se o ponto notável não possui segmento de média tensão que atenda ao critério
    ''' extra (vazio para qualquer segmento).
    ''' </summary>
    Public Function IsValid_Notable_Point_Not_Segment_Medium_Voltage(ByVal Id_Notable_Point As Double, ByVal Criterion As String) As Boolean
        Return Not Valid_Registry_Table("`id`", Clas_Objetos.CO_View_Segmento_Media_Tensao, Get_Criterion_Notable_Point_Segment(Id_Notable_Point) & IIf(Criterion.Trim.Length > 0, " AND " & Criterion, ""), Clas_Main.Integracao.BD_Falcon)
    End Function

    ''' <summary>
    ''' Verifica se a conexão secundária da unidade transformadora tem ao menos as fases do tipo de
    ''' fase/conexão informado pela sigla.
    ''' </summary>
    Public Function IsValid_Type_Connection_Phase_Secondary_Transformer(ByVal Txt_Sg_Phase_Connect As TextBox, ByVal Txt_Id_Un_Transformador As TextBox) As Boolean
        Dim Id_Secondary As Double = CDbl(Get_Value_Field_Table("`id_tipo_fase_conexao_secundaria`", Clas_Objetos.CO_View_Un_Transformador, "`id` = " & Val(Txt_Id_Un_Transformador.Text), 0, Clas_Main.Integracao.BD_Falcon, False, True))
        Dim Quantity_Secondary As Integer = CInt(Get_Value_Field_Table("`qt_fases`", Clas_Objetos.CO_Table_Tipo_Fase_Conexao, "`id` = " & Id_Secondary, 0, Clas_Main.Integracao.BD_Falcon, False, True))
        Dim Quantity_Meterage As Integer = CInt(Get_Value_Field_Table("`qt_fases`", Clas_Objetos.CO_Table_Tipo_Fase_Conexao, "`sigla` = '" & Set_String_MySql(Txt_Sg_Phase_Connect.Text, False) & "'", 0, Clas_Main.Integracao.BD_Falcon, False, True))
        Return Id_Secondary > 0 AndAlso Quantity_Secondary >= Quantity_Meterage
    End Function
#End Region

End Module
