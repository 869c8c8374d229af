' Builds SQL WHERE fragments as strings and answers access and rule checks for lighting points,
' consumer units, disconnector flows and regulators. Most builders take a column-name constant,
' strip its backticks and re-wrap it, then append a fixed status id or a value read from a form
' text box. The form-driven builders pick the filter from the normalized name of the sender
' control. Some of them depend on the module-wide Rule_Lamp_Measurement flag, which callers must
' set before asking for consumer-unit lookups or running the lamp validation. Composite builders
' combine the single-status fragments with OR/AND inside parentheses, so they can be joined safely
' into larger criteria.
Imports Falcon_Sup
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Business_Rules
#Region "Variaveis Modulo"
	''' <summary>
	''' Backing field for Rule_Lamp_Measurement. It is module-level, so one value is shared by every
	''' caller and stays until it is set again; it starts as False.
	''' </summary>
	Private isRule_Lamp_Measurement As Boolean
#End Region
#Region "Regra de Negócio Generica"

	''' <summary>
	''' The result is a constant fragment with no parameters, so it can be appended directly to any
	''' query on a table that has an `ativo` column.
	''' </summary>
	Public Function Get_Crietrion_Plot_Active_Generic() As String
		'retorna: (`ativo` = 1)
		Return "`ativo` = 1"
	End Function

#End Region

#Region "Regras de Negocio Outros Modulos"
	'**********************************************************************
	'* Pesquisa da Regra de Acesso do Usuário
	'**********************************************************************
	Public Function Get_Rule_Acess_Profile() As Integer
		' Reads `vl_rules` from the row matching the current user's id and the current menu
		' profile, so the result follows whichever user and profile Clas_Main holds at call time.
		Return Mod_Hand.Get_Value_Field_Table("`vl_rules`", "`cnf_user_access_profile`", "`id_user` = " & _
		 																							Clas_Main.Usuario.Id & " AND `id_profile` = " & Clas_Main.Usuario.Menu_Profile, 19, "", False, False)
	End Function

	'**********************************************************************
	'* Valida o Perfil de Acesso do Usuário para Movimentacao de Equipamentos
	'*
	'* Return: Boolean
	'**********************************************************************
	Public Function IsValid_Acess_Profile_Mov(ByVal Type_Mov_Eq As String) As Boolean
		' Starts as False, so a movement type that matches none of the three cases is denied
		' rather than allowed.
		Dim Rule_acess As Boolean = False

		'-- Perfil Não Definido
		Select Case Type_Mov_Eq
			'-- Realize a verificação do tipo de movimentação
			Case CO_Rule_Mov_Eq_Install
				'-- Verifique se a movimentação de Instalação de Equipamentos -> Insclusão de Equipamento/Transformador -> Ao Inserir Novo Equipamento/Transformador -> é permitda ao Perfil.
				Rule_acess = Clas_Main.Usuario.Rule_Include

			' Each case copies one permission flag from the current user. The movement type only
			' selects which flag is returned.
			Case CO_Rule_Mov_Eq_Remove
				'-- Verifique se a movimentação de Retirada de Equipamentos -> Exclusão de Equipamento/Transformador > Ao Remover um Equipamento/Transformador de uma unidade consumidora com a situação 'ATIVO' -> é permitda ao Perfil.

				Rule_acess = Clas_Main.Usuario.Rule_Remove
			' Replacement has its own flag, separate from install and remove, so a profile can
			' allow a swap while forbidding plain removal.
			Case CO_Rule_Mov_Eq_Replace
				'-- Verifique se a movimentação de Substituição de Equipamentos -> R elocar / Trocar Equipamento ou Transformador Novo ou Retirado para outra unidade consumidora -> é permitda ao Perfil.

				Rule_acess = Clas_Main.Usuario.Rule_Replace
		End Select

		' Returns the flag of the single case that matched. The constants are compared in order,
		' so if two of them held the same value, the first case would win.
		Return Rule_acess
	End Function

	'**********************************************************************
	'* Retorna Criterio de Pesquisa para Sub-Tabelas
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Cnf_Layer_Dsh_Search_Sub_Tables(ByRef Form_Owner As Form, ByRef sender As Object) As String
		' An empty result means the lookup gets no extra filter. Callers receive String.Empty for
		' any table not listed below.
		Dim Criterion As String = String.Empty
		' sender is Object, so .Name is late-bound. Any control passed in must expose a Name
		' property or this line fails at run time.
		Dim Table_Searched As String = Mod_Head.Normalize_Table_Name(sender.Name.ToString)
		Select Case Table_Searched
			Case CO_Table_Cnf_Layer_Rules
				' Stripping and then re-adding the backticks gives the same quoting whether or not
				' the constant already has them: "`id_cnf_layer`" and "id_cnf_layer" both become
				' "`id_cnf_layer`". The id comes from the owner form's text box named after the
				' parent table.
				Criterion = "`" & CO_Column_Id_Cnf_Layer.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Cnf_Layer, VbStrConv.ProperCase))
		End Select

		Return Criterion
	End Function

	'**********************************************************************
	'* Geração de Criterio de Pesquisa para Filtrar Ponto Notável filhas
	'* da Estrutura passada por Parametro
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Notable_Point_Strucutre(ByVal Id_Notable_Point As Double) As String
		' The Double is concatenated with its default string form, so a whole id such as 42 yields
		' "`col` = 42".
		Return "`" & CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point
	End Function

	'**********************************************************************
	'* Geração de Criterio de Pesquisa para Filtrar Ponto Notável filhas
	'* de Trecho passado por Parametro
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Notable_Point_Segment(ByVal Id_Notable_Point As Double) As String
		' A segment has two endpoint columns. The OR matches a segment when the point is at either
		' end, e.g. id 5 gives "(`a` = 5 OR `b` = 5)".
		Return "(`" & CO_Column_Id_Ponto_Notavel_1.Replace("`", "") & "` = " & Id_Notable_Point & " OR `" & CO_Column_Id_Ponto_Notavel_2.Replace("`", "") & "` = " & Id_Notable_Point & ")"
	End Function

	'**********************************************************************
	'* Geração de Criterio de Pesquisa para Filtrar Ponto Notável filhas
	'* de Trecho passado por Parametro
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Notable_Point_Segment_Previous_Next(ByVal Id_Notable_Point_1 As Double, ByVal Id_Notable_Point_2 As Double) As String
		' Joins two single-point segment tests with OR, so the result holds every segment that
		' touches either point. With points 3 and 8 it matches segments that have 3 or 8 at either
		' end.
		Return "((`" & CO_Column_Id_Ponto_Notavel_1.Replace("`", "") & "` = " & Id_Notable_Point_1 & " OR `" & CO_Column_Id_Ponto_Notavel_2.Replace("`", "") & "` = " & Id_Notable_Point_1 & ") OR " &
		 "(`" & CO_Column_Id_Ponto_Notavel_1.Replace("`", "") & "` = " & Id_Notable_Point_2 & " OR `" & CO_Column_Id_Ponto_Notavel_2.Replace("`", "") & "` = " & Id_Notable_Point_2 & "))"
	End Function
#End Region


#Region "Regra de Negocio Utilizadas Entre Unidades de Medida"
	''' <summary>
	''' Setting this changes the results of Get_Criterion_Ponto_Iluminacao_Search_Sub_Tables and
	''' IsValid_Rule_Lamp_Measurement_Un_Consumidor for all later calls, because both read the
	''' shared field.
	''' </summary>
	Public Property Rule_Lamp_Measurement() As Boolean
		Get
			Return isRule_Lamp_Measurement
		End Get
		Set(value As Boolean)
			isRule_Lamp_Measurement = value
		End Set
	End Property

	'**********************************************************************
	'* Retorna Criterio de Pesquisa para Sub-Tabelas
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Ponto_Iluminacao_Search_Sub_Tables(ByRef Form_Owner As Form, ByRef sender As Object) As String
		' Stays empty when no branch applies, including the consumer-unit table while
		' Rule_Lamp_Measurement is False.
		Dim Criterion As String = String.Empty
		' The sender name is normalized again in each ElseIf. The first table that matches decides
		' the criterion.
		If Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Un_Consumidor Then
			' The consumer-unit lookup is narrowed to the public-lighting class only while the
			' lamp-measurement rule is on. Otherwise it stays unfiltered.
			If Rule_Lamp_Measurement Then
				Criterion = CO_Criterion_Tipo_Classe_Iluminacao_Publica
			End If
		ElseIf Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Tipo_Classe Or Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Tipo_Classe_Sub Then
			' Both the class table and the sub-class table always get the public-lighting filter,
			' whatever the flag says.
			Criterion = CO_Criterion_Tipo_Classe_Iluminacao_Publica
		ElseIf Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Alimentador Then
			' These branches chain the lookups: feeders are filtered by the substation chosen on
			' the form, transformers by the chosen feeder, and power types by the chosen lamp
			' type. The parent field must be filled first for the filter to be meaningful.
			Criterion = "`" & CO_Column_Id_Subestacao.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Subestacao, VbStrConv.ProperCase))
		ElseIf Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Un_Transformador Then
			Criterion = "`" & CO_Column_Id_Alimentador.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Alimentador, VbStrConv.ProperCase))
		ElseIf Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Tipo_Potencia_Iluminacao Then
			Criterion = "`" & CO_Column_Id_Tipo_Lampada.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Tipo_Lampada, VbStrConv.ProperCase))
		End If

		Return Criterion
	End Function

	'**********************************************************************
	'* Valida Regra Un. Consumidor do Tipo Classe Iluminação Pública na
	'* Determinação da Unidade de Medida: Lâmpada Instalada e Lâmpada Fora
	'* de Serviço
	'*
	'* Return: Boolean
	'**********************************************************************
	Public Function IsValid_Rule_Lamp_Measurement_Un_Consumidor(ByVal Id As Long) As Boolean
		' Defaults to valid, so with the rule off every id passes without a database read.
		Dim Rule_Valid As Boolean = True
		If Rule_Lamp_Measurement Then
			' Reads the unit's `id_tipo_classe` by id and rejects the unit when that value differs
			' from the public-lighting class constant.
			If Mod_Hand.Get_Value_Field_Table("`id_tipo_classe`", "`" & CO_Table_Un_Consumidor.Replace("`", "") & "`", "`id` = " & Id, Nothing, "", True, False) <> CO_Criterion_Field_Id_Tipo_Classe_Iluminacao_Publica Then
				Rule_Valid = False
			End If
		End If

		Return Rule_Valid
	End Function

#End Region

#Region "Regras - Ponto Iluminação"
	''' <summary>
	''' Fixed situation ids for lighting points (1–5). The position ids below reuse 1–11, so the
	''' same number means different things depending on whether it is compared with the situation
	''' column or the position column.
	''' </summary>
	Public ReadOnly Property Id_Lighting_Point_Situation_Installed() As Long
		Get
			Return 1
		End Get
	End Property

#Region "Situação: Retirado"
	'-- Situação: Retirado
	Public ReadOnly Property Id_Lighting_Point_Situation_Retired() As Long
		Get
			Return 2
		End Get
	End Property
#End Region

#Region "Situação: Desativado"
	'-- Situação: Desativado
	Public ReadOnly Property Id_Lighting_Point_Situation_Deactive() As Long
		Get
			Return 3
		End Get
	End Property
#End Region

#Region "Situação: Construção"
	'-- Situação: Construção
	Public ReadOnly Property Id_Lighting_Point_Situation_Construction() As Long
		Get
			Return 4
		End Get
	End Property
#End Region

#Region "Situação: Projeto"
	'-- Situação: Projeto
	Public ReadOnly Property Id_Lighting_Point_Situation_Project() As Long
		Get
			Return 5
		End Get
	End Property
#End Region

#Region "Posição: Almoxarifado"
	'-- Posição: Almoxarifado
	Public ReadOnly Property Id_Lighting_Point_Position_Warehouse() As Long
		Get
			Return 1
		End Get
	End Property
#End Region

#Region "Posição: Previsão de Freguês"
	'-- Posição: Previsão de Freguês
	Public ReadOnly Property Id_Lighting_Point_Position_Installation_Preview() As Long
		Get
			Return 2
		End Get
	End Property
#End Region

#Region "Posição: Rede da Companhia"
	'-- Posição: Rede da Companhia
	Public ReadOnly Property Id_Lighting_Point_Position_Network_Company() As Long
		Get
			Return 3
		End Get
	End Property
#End Region

#Region "Posição: Rede Particular"
	'-- Posição: Rede Particular
	Public ReadOnly Property Id_Lighting_Point_Position_Network_Private() As Long
		Get
			Return 4
		End Get
	End Property
#End Region

#Region "Posição: Emprestimo de outras Empresas"
	'-- Posição: Emprestimo de outras Empresas
	Public ReadOnly Property Id_Lighting_Point_Position_Borrowed_Other_Agents() As Long
		Get
			Return 5
		End Get
	End Property
#End Region

#Region "Posição: Emprestimo de Consumidor"
	'-- Posição: Emprestimo de Consumidor
	Public ReadOnly Property Id_Lighting_Point_Position_Borrowed_Consumer() As Long
		Get
			Return 6
		End Get
	End Property
#End Region

#Region "Posição: Conserto de Regiao"
	'-- Posição: Conserto de Regiao
	Public ReadOnly Property Id_Lighting_Point_Position_Repair_In_Region() As Long
		Get
			Return 7
		End Get
	End Property
#End Region

#Region "Posição: Conserto de Centro de Manutenção"
	'-- Posição: Conserto de Centro de Manutenção
	Public ReadOnly Property Id_Lighting_Point_Position_Repair_Maintenance_Center() As Long
		Get
			Return 8
		End Get
	End Property
#End Region

#Region "Posição: Conserto de Terceiros"
	'-- Posição: Conserto de Terceiros
	Public ReadOnly Property Id_Lighting_Point_Position_Repair_Contractor() As Long
		Get
			Return 9
		End Get
	End Property
#End Region

#Region "Posição: Sucata"
	'-- Posição: Sucata
	Public ReadOnly Property Id_Lighting_Point_Position_Scrap() As Long
		Get
			Return 10
		End Get
	End Property
#End Region


#Region "Posição: Sem Posição"
	'-- Posição: Sem Posição
	Public ReadOnly Property Id_Lighting_Point_Position_No() As Long
		Get
			Return 11
		End Get
	End Property
#End Region


#Region "Plotagem Ponto Iluminação"
	'**********************************************************************
	'* Criterio Plotagem para Pontos Instalados
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Plot_Lighting_Point_Situation_Installed() As String
		' Each situation builder has the same shape, e.g. "`<situation column>` = 1" for
		' installed. Only the property supplying the id changes.
		Return "`" & CO_Column_Id_Situacao_Ponto_Iluminacao.Replace("`", "") & "` = " & Id_Lighting_Point_Situation_Installed
	End Function

	'**********************************************************************
	'* Criterio Plotagem para Pontos Retirados
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Plot_Lighting_Point_Situation_Retired() As String
		Return "`" & CO_Column_Id_Situacao_Ponto_Iluminacao.Replace("`", "") & "` = " & Id_Lighting_Point_Situation_Retired
	End Function

	'**********************************************************************
	'* Criterio Plotagem para Pontos Desativados
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Plot_Lighting_Point_Situation_Deactive() As String
		Return "`" & CO_Column_Id_Situacao_Ponto_Iluminacao.Replace("`", "") & "` = " & Id_Lighting_Point_Situation_Deactive
	End Function

	'**********************************************************************
	'* Criterio Plotagem para Pontos em Construção
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Plot_Lighting_Point_Situation_Construction() As String
		Return "`" & CO_Column_Id_Situacao_Ponto_Iluminacao.Replace("`", "") & "` = " & Id_Lighting_Point_Situation_Construction
	End Function

	'**********************************************************************
	'* Criterio Plotagem para Pontos em Projeto
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Plot_Lighting_Point_Situation_Project() As String
		Return "`" & CO_Column_Id_Situacao_Ponto_Iluminacao.Replace("`", "") & "` = " & Id_Lighting_Point_Situation_Project
	End Function

	'**********************************************************************
	'* Criterio Plotagem para Pontos Instalados e/ou Construção
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Plot_Lighting_Point_Situation_Installed_Construction() As String
		' Wraps the OR in parentheses so it can be ANDed with other terms without changing
		' precedence, giving "(`col` = 1 OR `col` = 4)".
		Return "(" & Get_Criterion_Plot_Lighting_Point_Situation_Installed() & " OR " & Get_Criterion_Plot_Lighting_Point_Situation_Construction() & ")"
	End Function

#End Region

#End Region

#Region "Regras - Un. Consumidor"

	'**********************************************************************
	'* Retorna Criterio de Pesquisa para Sub-Tabelas
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Un_Consumidor_Search_Sub_Tables(ByRef Form_Owner As Form, ByRef sender As Object) As String
		' Empty means no filter for any sender table not listed.
		Dim Criterion As String = String.Empty
		' Holds the service-connection id from the form. It decides whether the id clause is added
		' at the end.
		Dim Id As Double = 0
		If Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Tipo_Classe_Sub Then
			' Sub-classes are limited to the class chosen on the form, mirroring the parent-child
			' chain used for feeders and transformers below.
			Criterion = "`" & CO_Column_Id_Tipo_Classe.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Tipo_Classe, VbStrConv.ProperCase))
		ElseIf Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Alimentador Then
			Criterion = "`" & CO_Column_Id_Subestacao.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Subestacao, VbStrConv.ProperCase))
		ElseIf Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Un_Transformador Then
			Criterion = "`" & CO_Column_Id_Alimentador.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Alimentador, VbStrConv.ProperCase))
		ElseIf Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Un_Seccionador Then
			' Disconnectors are filtered by feeder exactly as transformers are.
			Criterion = "`" & CO_Column_Id_Alimentador.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Alimentador, VbStrConv.ProperCase))
		ElseIf Mod_Head.Normalize_Table_Name(sender.Name.ToString) = CO_Table_Eq_Medidor Then
			' An always-true condition, so the meter lookup gets a non-empty criterion that still
			' returns every row.
			Criterion = "1 = 1"
		ElseIf Mod_Head.Normalize_Table_Name(sender.Name.ToString.Replace("`", "")) = CO_Table_Ramal_Ligacao Then
			Id = Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Ramal_Ligacao, VbStrConv.ProperCase))
			' Requires all five parents chosen on the form to match at once: substation, feeder,
			' transformer, notable point (first endpoint column) and region. An unset parent
			' contributes whatever value the form returns for it.
			Criterion = "`" & CO_Column_Id_Subestacao.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Subestacao, VbStrConv.ProperCase)) & " AND `" & CO_Column_Id_Alimentador.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Alimentador, VbStrConv.ProperCase)) & " AND `" & CO_Column_Id_Un_Transformador.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Un_Transformador, VbStrConv.ProperCase)) & " AND `" & CO_Column_Id_Ponto_Notavel_1.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Ponto_Notavel, VbStrConv.ProperCase)) & " AND `" & CO_Column_Id_Regiao.Replace("`", "") & "` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Regiao, VbStrConv.ProperCase))
			' IIf evaluates both of its arguments, so the form lookup runs even when Id is 0. The
			' `id` clause is appended only when a connection id is already present.
			Criterion &= IIf(Id = 0, "", " AND `id` = " & Clas_Objetos.Get_Value_Field_Id(Form_Owner, CO_TextBox_Id & "_" & StrConv(CO_Table_Ramal_Ligacao, VbStrConv.ProperCase)))
		End If

		Return Criterion
	End Function


#Region "Situação Un. Consumidor"
	'-- Situacao Ligada Cadastrada
	Public ReadOnly Property Id_Un_Consumer_Situation_Turn_On() As Long
		Get
			Return 1
		End Get
	End Property

	'-- Situacao Desligada
	Public ReadOnly Property Id_Un_Consumer_Situation_Turn_Off() As Long
		Get
			Return 2
		End Get
	End Property

	'-- Situacao Desativada
	Public ReadOnly Property Id_Un_Consumer_Situation_Disable() As Long
		Get
			Return 3
		End Get
	End Property

	'-- Situacao Suspensa
	Public ReadOnly Property Id_Un_Consumer_Situation_Suspend() As Long
		Get
			Return 4
		End Get
	End Property

	'-- Situacao Temporariamente Desligada
	Public ReadOnly Property Id_Un_Consumer_Situation_Temporarily_Off() As Long
		Get
			Return 5
		End Get
	End Property
#End Region

#Region "Posicao Un. Consumidor"
	'-- Posicao Ligada Cadastrada
	Public ReadOnly Property Id_Un_Consumer_Position_In_Turn_On() As Long
		Get
			Return 1
		End Get
	End Property

	'-- Posicao Em Contrucao
	Public ReadOnly Property Id_Un_Consumer_Position_Construction() As Long
		Get
			Return 2
		End Get
	End Property

	'-- Posicao Em Projeto
	Public ReadOnly Property Id_Un_Consumer_Position_Project() As Long
		Get
			Return 3
		End Get
	End Property

	'-- Posicao Pontas Aéreas
	Public ReadOnly Property Id_Un_Consumer_Position_Pending_Point() As Long
		Get
			Return 4
		End Get
	End Property

	'-- Posicao Desligada
	Public ReadOnly Property Id_Un_Consumer_Position_In_Turn_Off() As Long
		Get
			Return 5
		End Get
	End Property
#End Region


#Region "Criterios Un. Consumidor"

	''' <summary>
	''' A parameterized read-only property that behaves like a function. It returns "`&lt;notable
	''' point column&gt;` = id" for the given point.
	''' </summary>
	Public ReadOnly Property Get_Criterion_Id_Un_Consumer_Id_Notable_Point(ByVal Id_Notable_Point As Double) As String
		Get
			Return "`" & CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point
		End Get
	End Property

	Public Function Get_Griterio_Un_Consumer_Type_Group_Voltage(ByVal Id_Type_Group_Voltage As Double) As String
		' Same pattern for the voltage group column. The Double id is concatenated with its
		' default string form.
		Return "`" & CO_Column_Id_Tipo_Grupo_Tensao.Replace("`", "") & "` = " & Id_Type_Group_Voltage
	End Function

	Public Function Get_Criterion_Plot_Un_Consumer_Situation_Turn_On() As String
		' Situation builders compare with the situation column and position builders with the
		' position column. Turn-on pairs situation 1 with position 1.
		Return "`" & CO_Column_Id_Situacao_Un_Consumidor.Replace("`", "") & "` = " & Id_Un_Consumer_Situation_Turn_On
	End Function

	Public Function Get_Criterion_Plot_Un_Consumer_Position_Turn_On() As String
		Return "`" & CO_Column_Id_Posicao_Un_Consumidor.Replace("`", "") & "` = " & Id_Un_Consumer_Position_In_Turn_On
	End Function

	Public Function Get_Criterion_Plot_Un_Consumer_Situation_Turn_Off() As String
		Return "`" & CO_Column_Id_Situacao_Un_Consumidor.Replace("`", "") & "` = " & Id_Un_Consumer_Situation_Turn_Off
	End Function

	Public Function Get_Criterion_Plot_Un_Consumer_Situation_Disable() As String
		Return "`" & CO_Column_Id_Situacao_Un_Consumidor.Replace("`", "") & "` = " & Id_Un_Consumer_Situation_Disable
	End Function

	Public Function Get_Criterion_Plot_Un_Consumer_Position_Turn_Off() As String
		Return "`" & CO_Column_Id_Posicao_Un_Consumidor.Replace("`", "") & "` = " & Id_Un_Consumer_Position_In_Turn_Off
	End Function

	Public Function Get_Criterion_Plot_Un_Consumer_Situation_Position_Turn_On() As String
		' Matches units that are either in situation "on" or in position "on": "(`sit` = 1 OR
		' `pos` = 1)".
		Return "(" & Get_Criterion_Plot_Un_Consumer_Situation_Turn_On() & " OR " & Get_Criterion_Plot_Un_Consumer_Position_Turn_On() & ")"
	End Function

	Public Function Get_Criterion_Plot_Un_Consumer_Situation_Position_Turn_Off() As String
		' Requires a situation of off or disabled together with position off: "((`sit` = 2 OR
		' `sit` = 3) AND `pos` = 5)". The inner parentheses keep the OR from binding to the AND.
		Return "((" & Get_Criterion_Plot_Un_Consumer_Situation_Turn_Off() & " OR " & Get_Criterion_Plot_Un_Consumer_Situation_Disable() & ") AND " & Get_Criterion_Plot_Un_Consumer_Position_Turn_Off() & ")"
	End Function

#End Region



#End Region

#Region "Regras - Flx_uns"
	Public Function Get_Criterion_Flx_Uns_All(ByVal Id_Unity_Disconnector As Double, Optional Field_Id_Pri As Boolean = True) As String
		' A correlated subquery: the outer query must alias its table as `pri`. Field_Id_Pri picks
		' `pri`.`id_un_seccionador` or `pri`.`id`. A row qualifies when `flx_uns_all` lists it as
		' a child of the given disconnector, or when it is that disconnector itself and the
		' disconnector has at least one entry as a parent.
		Return "EXISTS (SELECT * FROM `flx_uns_all` `t2` WHERE `t2`.`id_parent` = " & Id_Unity_Disconnector & " AND (`t2`.`id_un_seccionador` = `pri`." & IIf(Field_Id_Pri, "`id_un_seccionador`", "`id`") & " OR `t2`.`id_parent` = `pri`." & IIf(Field_Id_Pri, "`id_un_seccionador`", "`id`") & "))"
	End Function

	Public Function Get_Criterion_Flx_Uns_All_Not_Father(ByVal Id_Unity_Disconnector As Double, Optional Field_Id_Pri As Boolean = True) As String
		' Excludes the given disconnector itself, e.g. id 7 gives "`pri`.`id_un_seccionador` <>
		' 7". ANDed with Get_Criterion_Flx_Uns_All, it leaves only the children.
		Return "`pri`." & IIf(Field_Id_Pri, "`id_un_seccionador`", "`id`") & " <> " & Id_Unity_Disconnector
	End Function
#End Region

#Region "Regras - Un. Regulador"

	'**********************************************************************
	'* Retorna Criterio de Pesquisa para Sub-Tabelas
	'*
	'* Return: String
	'**********************************************************************
	Public Function Get_Criterion_Un_Regulador_Search_Sub_Tables(ByRef Form_Owner As Form, ByRef sender As Object) As String
		Dim Criterion As String = String.Empty

		' The name is normalized once and then matched in a Select Case, unlike the repeated
		' ElseIf normalization in the other builders.
		Dim Table_Searched As String = Mod_Head.Normalize_Table_Name(sender.Name.ToString)
		' Only the unit type lookup is restricted. It is limited to regulator groups, and
		' every other table gets an empty criterion.
		Select Case Table_Searched
			Case CO_Table_Tipo_Unidade
				Criterion = CO_Criterion_Tipo_Unidade_Grupo_Regulador
		End Select

		Return Criterion
	End Function


#End Region
End Module
