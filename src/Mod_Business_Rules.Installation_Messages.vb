' Holds business rules and Portuguese user messages for installing network items such as
' transformers, disconnectors, notable points, segments and consumer units. Three validators take
' form controls as Object and read Name and Text by late binding. They return False only for an id
' textbox of the expected table that holds a numeric zero. A fourth validator flags a distance
' that strays from a total length by more than Gps.Precision. A selector picks a missing-structure
' message for a notable point from its voltage group id, and returns an empty string when nothing
' is wrong. The remaining read-only properties return fixed text or, for situation and position
' ids, text chosen by Select Case.
Imports Falcon_Dic.Clas_Controles
Imports Falcon_Dic.Clas_Objetos
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Clas_Main
Partial Public Module Mod_Business_Rules

#Region "Enum"

    ''' <summary>
    ''' Movement kinds for equipment are numbered from 1, so the default value 0 of a variable of
    ''' this type matches no named member.
    ''' </summary>
    Public Enum Type_Eq_Moviment
        Install = 1
        Retired = 2
        Disable = 3
        Repair = 4
    End Enum

#End Region
#Region "Validar Informação Instalação que não estão nas regras, que não podem ficar na em branco."

#Region "Transformadora"
    ''' <summary>
    ''' Returns False only when every gate passes. Both names must normalize to the transformer
    ''' table (its constant stripped of backticks) and the voltage group table. Both controls must
    ''' be TextBoxes whose names start with the id prefix, ignoring case, and both texts must be
    ''' numeric. Finally, the transformer id must be 0 while the voltage group id is 3. Any other
    ''' control type, table, prefix or non-numeric text keeps the default True, and that includes an
    ''' empty box, since IsNumeric of an empty string is False. Name and Text are read by late
    ''' binding on Object, so a control lacking them raises at run time.
    ''' </summary>
    Public Function IsValid_Information_Transformer_Installation(ByVal Transformer_Installation As Object,
                                                                 ByVal Group_Voltage_Type As Object) As Boolean
        'Define valor do retorno
        Dim value As Boolean = True

        'Verifica se a tabela da texbox é a do tabela do trafo, e se a tabela da textbox do grupo de tensao é a do tabela do grupo de tensao

        If Normalize_Table_Name(Transformer_Installation.Name.ToString()) = CO_Table_Un_Transformador.Replace("`", "") And Normalize_Table_Name(Group_Voltage_Type.Name.ToString()) = CO_Table_Tipo_Grupo_Tensao Then

            'Verifica se o objeto textbox é o objeto textbox
            If TypeOf Transformer_Installation Is TextBox And TypeOf Group_Voltage_Type Is TextBox Then

                'Verifica se primeiras letras do campo é o id dos dois para garantir que é o campo id, em todas as tabelas de formação e apresentação
                If Left(Transformer_Installation.Name.ToString(), CO_TextBox_Id.Length).ToLower = CO_TextBox_Id.ToLower And Left(Group_Voltage_Type.Name.ToString(), CO_TextBox_Id.Length).ToLower = CO_TextBox_Id.ToLower Then

                    'Verifica se o valor da textbox é númerico
                    If IsNumeric(Transformer_Installation.Text) And IsNumeric(Group_Voltage_Type.Text) Then

                        'Verifica o valor do txt igual a 0 e valor de textboxIdGrupoTensao ==3
                        If CLng(Transformer_Installation.Text) = 0 And CLng(Group_Voltage_Type.Text) = 3 Then
                            ' For example, transformer text "0" with group text "3" reaches here
                            ' and yields False, while "0" with "2", or "5" with "3", stays True. A
                            ' text such as "0.4" also counts as zero because CLng rounds it, and
                            ' numeric text beyond the Long range makes CLng throw.
                            value = False
                        End If

                    End If

                End If

            End If

        End If

        'Retorna
        Return value
    End Function
    ''' <summary>
    ''' Follows the same gate pattern as the transformer check but for one control. It returns False
    ''' only for a TextBox of the disconnector table whose name starts with the id prefix and whose
    ''' text is numeric zero; everything else, blank text included, returns True.
    ''' </summary>
    Public Function IsValid_Information_Disconnector_Installation(ByVal Disconnector_Installation As Object) As Boolean
        'Define valor do retorno
        Dim value As Boolean = True
        ' The name goes through Normalize_Table_Name and then Normalize_Table_Name_In_Column_Name
        ' before lowercasing, and the constant is lowercased with backticks removed, so the table
        ' match ignores case. This runs before the TypeOf test, so a null argument or an object
        ' with no Name member raises instead of returning True.
        Dim Name As String = Normalize_Table_Name_In_Column_Name(Normalize_Table_Name(Disconnector_Installation.Name.ToString())).ToLower

        'Verifica se a tabela da texbox é a do tabela do Seccionador
        If Name = CO_Table_Un_Seccionador.Replace("`", "").ToLower Then

            'Verifica se o objeto textbox é o objeto textbox
            If TypeOf Disconnector_Installation Is TextBox Then

                'Verifica se primeiras letras do campo é o id para garantir que é o campo id, em todas as tabelas de formação e apresentação
                If Left(Disconnector_Installation.Name.ToString(), CO_TextBox_Id.Length).ToLower = CO_TextBox_Id.ToLower Then

                    'Verifica valor é númerico
                    If IsNumeric(Disconnector_Installation.Text) Then

                        'Verifica o valor do txt igual a 0. Nesse caso, não pode ficar em branco
                        If CLng(Disconnector_Installation.Text) = 0 Then
                            ' Text such as "0" or "00" lands here, while "12" keeps True. Text
                            ' like "abc" never reaches the CLng call because IsNumeric rejects it
                            ' first.
                            value = False
                        End If
                    End If
                End If
            End If
        End If
        'Retorna
        Return value
    End Function
    ''' <summary>
    ''' Mirrors the disconnector check against the notable point table constant, so a notable point
    ''' id textbox is rejected only when it holds numeric zero.
    ''' </summary>
    Public Function IsValid_Information_Notable_Point(ByVal Notable_Point As Object) As Boolean
        'Define valor do retorno
        Dim value As Boolean = True
        ' Applies the same double normalization and lowercasing as the disconnector check, so the
        ' comparison below is case-insensitive on both sides.
        Dim Name As String = Normalize_Table_Name_In_Column_Name(Normalize_Table_Name(Notable_Point.Name.ToString())).ToLower

        'Verifica se a tabela da texbox é a do tabela do Ponto notável
        If Name = CO_Table_Ponto_Notavel.Replace("`", "").ToLower Then

            'Verifica se o objeto textbox é o objeto textbox
            If TypeOf Notable_Point Is TextBox Then

                'Verifica se primeiras letras do campo é o id para garantir que é o campo id, em todas as tabelas de formação e apresentação
                If Left(Notable_Point.Name.ToString(), CO_TextBox_Id.Length).ToLower = CO_TextBox_Id.ToLower Then

                    'Verifica valor é númerico
                    If IsNumeric(Notable_Point.Text) Then

                        'Verifica o valor do txt igual a 0. Nesse caso, não pode ficar em branco
                        If CLng(Notable_Point.Text) = 0 Then
                            ' Only reachable with numeric text equal to zero after CLng, for
                            ' example "0" or "0.2"; a blank box fails the IsNumeric test and keeps
                            ' True.
                            value = False
                        End If
                    End If
                End If
            End If
        End If
        'Retorna
        Return value
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Returns True when the two measures disagree, not when they are valid. Both values must be
    ''' positive, and the distance must lie outside the band Total_Length plus or minus
    ''' Gps.Precision. With a precision of 5 and a total length of 100, a distance of 106 or 94
    ''' gives True, while 105, 95 or 100 give False because the comparisons are strict. A zero or
    ''' negative value on either side short-circuits to False through AndAlso.
    ''' </summary>
    Public Function IsValid_Information_Distance_Total_Length(ByVal Distance As Double,
                                                              ByVal Total_Length As Double) As Boolean
        'Define o valor de retorno
        Dim Value As Boolean = False
        'Verifica se a distacia é maior que zero e a extensão é maior que zero
        If Distance > 0 AndAlso Total_Length > 0 Then
            'Verifica se a distância diferente do comprimento small ou maior
            If Distance > Total_Length + Gps.Precision OrElse Distance < Total_Length - Gps.Precision Then
                ' Reaching here means the difference exceeds the tolerance, the case described by
                ' Message_Information_Distance_Total_Length.
                Value = True
            End If
        End If
        'Retorna
        Return Value
    End Function

#Region "Conexão coerente entre segmentos e pontos notáveis"
    ''' <summary>
    ''' Returns an empty string when the point's connection is acceptable for its voltage group, and
    ''' a message otherwise. Select Case compares the Double id against the voltage group constants
    ''' and takes the first Case that matches. Each helper is called with an empty string as its
    ''' second argument.
    ''' </summary>
    Public Function Get_Msg_Valid_Structure_Notable_Point_Connection(ByVal Id_Notable_Point As Double,
                                                                     ByVal Id_Type_Group_Voltage As Double,
                                                                     Optional ByVal Criterion As String = "") As String
        'Define o valor de retorno
        Dim value As String = String.Empty
        'Para o caso dos consumidores, a estrutura de baixa pode não existir como também pode existir, embora som aleatória, mas vale a conexão.
        Select Case Id_Type_Group_Voltage
            ' High voltage points are exempt, so their result is always empty whatever structures
            ' the point has.
            Case Id_Type_Group_Voltage_High 'Critério de isenção
                value = "" 'Não fazer validação para as estruturas de alta tensão

            Case Id_Type_Group_Voltage_Medium 'Obrigatório segmento primário

                ' A True result from this helper triggers the message, so True here reports a
                ' missing medium voltage segment at the connection point.
                If IsValid_Notable_Point_Not_Segment_Medium_Voltage(Id_Notable_Point, "") Then
                    value = Message_Rule_Not_Exists_Structure_Medium_Voltage
                End If

            ' AndAlso makes the transformer unit lookup run only when the low voltage segment
            ' check has already returned True.
            Case Id_Type_Group_Voltage_Lower

                ' The low voltage message is given when the point has neither a low voltage segment
                ' nor a transformer unit.
                If IsValid_Notable_Point_Not_Segment_Low_Voltage(Id_Notable_Point, "") AndAlso
                    Not IsValid_Notable_Point_Tranformer_Unit(Id_Notable_Point, "") Then
                    'Não existe ponto notável/Exsiste segmento secundário ou instalação transformadora
                    value = Message_Rule_Not_Exists_Structure_Low_Voltage
                End If
            ' Unrecognised ids, including 0, return empty, so the return value alone cannot tell
            ' them apart from a valid connection.
            Case Else
                value = ""
        End Select
        'Retorna
        Return value
    End Function
#End Region

#Region "Mensagens"
    ''' <summary>
    ''' Each message property rebuilds its string on every read and depends on no state. Most open
    ''' with a heading line joined by vbNewLine to the detail lines.
    ''' </summary>
    Public ReadOnly Property Message_Unity_Consumer_Call_Extension As String
        Get
            Return "Este consumidor possui ramal de ligação"
        End Get
    End Property
    Public ReadOnly Property Message_Unity_Consumer_Eq_Meterage As String
        Get
            Return "Este consumidor possui equipamento medidor"
        End Get
    End Property
    ''' <summary>
    ''' Describes the case in which IsValid_Information_Distance_Total_Length returns True.
    ''' </summary>
    Public ReadOnly Property Message_Information_Distance_Total_Length As String
        Get
            Return "A distância está fora da tolerância do GPS com o comprimento total."
        End Get
    End Property
    ''' <summary>
    ''' Describes the case IsValid_Information_Transformer_Installation rejects: a zero transformer
    ''' id with voltage group 3.
    ''' </summary>
    Public ReadOnly Property Message_Not_Information_Transformer_Installation As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                "Não foi informado a instalação transformadora"
        End Get
    End Property

    ''' <summary>
    ''' Describes the zero disconnector id rejected by
    ''' IsValid_Information_Disconnector_Installation.
    ''' </summary>
    Public ReadOnly Property Message_Not_Information_Disconnector_Installation As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                "Não foi informado a instalação seccionadora"
        End Get
    End Property
    ''' <summary>
    ''' Describes the zero notable point id rejected by IsValid_Information_Notable_Point.
    ''' </summary>
    Public ReadOnly Property Message_Not_Information_Notable_Point As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                "Não foi informado o ponto de conexão"
        End Get
    End Property

    Public ReadOnly Property Message_Rule_Not_Exists_Phase_Equals As String
        Get
            Return "Verifique a incompatibilidade" & vbNewLine &
                    "- O Ponto de Conexão não possui faseamento adequado"
        End Get
    End Property

    Public ReadOnly Property Message_Rule_Not_Exists_Structure_High_Voltage As String
        Get
            Return "Verifique a incompatibilidades" & vbNewLine &
                "Ponto notável não possui em seu ponto de conexão" & vbNewLine &
                "- segmento de alta tensão "
        End Get
    End Property

    ''' <summary>
    ''' Returned by Get_Msg_Valid_Structure_Notable_Point_Connection for the medium voltage group
    ''' when the point lacks a medium voltage segment.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Not_Exists_Structure_Medium_Voltage As String
        Get
            Return "Verifique a incompatibilidades" & vbNewLine &
                   "Ponto notável não possui em seu ponto de conexão- segmento de média tensão "
        End Get
    End Property
    ''' <summary>
    ''' Returned by the low voltage branch when the point has neither of the two structures it
    ''' lists.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Not_Exists_Structure_Low_Voltage As String
        Get
            Return "Verifique a incompatibilidades" & vbNewLine &
                    "Ponto notável não possui  em seu ponto de conexão" & vbNewLine &
                        "- instalação transformador ou " & vbNewLine &
                        "- segmento de baixa tensão"
        End Get
    End Property
    ''' <summary>
    ''' Lists the three alternatives together (transformer installation, low voltage segment or
    ''' medium voltage segment), unlike the single-voltage texts the selector returns.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Not_Exists_Structure As String
        Get
            Return "Verifique as incompatibilidades" & vbNewLine &
                    "Ponto notável não possui  em seu ponto de conexão" & vbNewLine &
                        "- instalação transformador ou " & vbNewLine &
                        "- segmento de baixa tensão ou " & vbNewLine &
                        "- segmento de média tensão"
        End Get
    End Property

    ''' <summary>
    ''' Reports a combination of voltage group, subclass and tariff group that falls outside the
    ''' allowed relationship rules.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Gru_Clas_Tar As String
        Get
            Return "Verifique as incompatibilidades:" & vbNewLine &
                    "(*) As informações abaixo não estão condizentes com as regras de relacionamento permitidas" & vbNewLine &
                        "- Grupo de Tensão" & vbNewLine &
                        "- Sub-Classe" & vbNewLine &
                        "- Grupo Tarifário"
        End Get
    End Property
    Public ReadOnly Property Message_Region_Notable_Point As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        "- Região informada diferente da região do ponto notável"
        End Get
    End Property
    ''' <summary>
    ''' Compares the informed voltage type with the secondary voltage of the transformer equipment.
    ''' </summary>
    Public ReadOnly Property Message_Type_Secondary_Votage As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - O tipo de tensão informada não está de acordo com a tensão secundária" &
                        " do equipamento transformador"
        End Get
    End Property
    Public ReadOnly Property Message_Type_Connection_Phase_Secondary As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - O tipo da fase de conexão informada não é permitida com o tipo da fase de conexão" &
                        " secundária/terciária na instalação do transformador"
        End Get
    End Property
    ''' <summary>
    ''' The four feeder messages differ only in the installation kind they name: transformer,
    ''' regulator, disconnector or reactive compensator.
    ''' </summary>
    Public ReadOnly Property Message_Transformer_Feeder As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A instalação transformadora não pertence ao alimentador informado"
        End Get
    End Property

    Public ReadOnly Property Message_Regulator_Feeder As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A instalação reguladora não pertence ao alimentador informado"
        End Get
    End Property

    Public ReadOnly Property Message_Disconnector_Feeder As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A instalação seccionadora não pertence ao alimentador informado"
        End Get
    End Property

    Public ReadOnly Property Message_Compensator_Reactive_Feeder As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A instalação compensadora de reativo não pertence ao alimentador informado"
        End Get
    End Property

    ''' <summary>
    ''' Applies the same pattern one level up, checking the feeder against the substation.
    ''' </summary>
    Public ReadOnly Property Message_Feeder_Substation As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - O alimentador não pertence a subestaçção informada"
        End Get
    End Property

    ''' <summary>
    ''' The lighting power type must agree with the informed lamp type.
    ''' </summary>
    Public ReadOnly Property Message_Type_Lighting_Power_Type_Lamp As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - O tipo de potência da iluminação informado não está de acordo " &
                        "com o tipo de lâmpada informado"
        End Get
    End Property
    ''' <summary>
    ''' Checks the connection phase against the low voltage segment's phase; the next two properties
    ''' repeat this for the medium voltage segment and the connection extension.
    ''' </summary>
    Public ReadOnly Property Message_Type_Connection_Phase_Secondary_Line_Secondary As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - O tipo da fase de conexão informada não é permitida com o tipo de" &
                        " fase de conexão no segmento de baixa tensão"
        End Get
    End Property

    Public ReadOnly Property Message_Type_Connection_Phase_Primary_Line_Primary As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - O tipo da fase de conexão informada não é permitida com o tipo de" &
                        " fase de conexão no segmento de média tensão"
        End Get
    End Property
    Public ReadOnly Property Message_Type_Connection_Phase_Connection_Extension As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - O tipo da fase de conexão informada não é permitida com o tipo de" &
                        " fase de conexão do ramal de ligação"
        End Get
    End Property

    Public ReadOnly Property Message_Notable_Point_XY As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        "Não existe ponto notável na coordenada informada"
        End Get
    End Property
    ''' <summary>
    ''' The two literals are joined with + instead of &amp;. With both operands strings this
    ''' concatenates, but a numeric operand here would make + attempt addition.
    ''' </summary>
    Public ReadOnly Property Message_Phase_X_Phase_Connection As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - Os valores da sequência da fase de conexão (X1,X2,X3) " +
                        "estão inconsistente com o tipo definido na fase de conexão primária"
        End Get
    End Property

    Public ReadOnly Property Message_Notable_Point_Not_Segment_Medium_Voltage_Previous_Next As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - Este ponto notável não possui segmento de média tensão anterior ou posterior"
        End Get
    End Property
    ''' <summary>
    ''' Unlike the previous/next text above, this and the low voltage variant report that a segment
    ''' already exists at the point.
    ''' </summary>
    Public ReadOnly Property Message_Notable_Point_Not_Segment_Medium_Voltage As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - Este ponto notável já possui segmento de média tensão"
        End Get
    End Property
    Public ReadOnly Property Message_Notable_Point_Not_Segment_Low_Voltage As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - Este ponto notável já possui segmento de baixa tensão"
        End Get
    End Property
    ''' <summary>
    ''' Reports a meter already tied to a different consumer unit.
    ''' </summary>
    Public ReadOnly Property Message_Eq_Meterage_In_Use As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - Este equipamento medidor já está em uso por outra unidade consumidora"
        End Get
    End Property
    Public ReadOnly Property Message_Eq_Meterega_Phase_Connecction As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A fase de conexão do equipamento medidor está incompatível com " &
                        "a fase de conexão da unidade consumidora"
        End Get
    End Property

    ''' <summary>
    ''' Compares the meter's poles with the number of connection phases of the consumer unit.
    ''' </summary>
    Public ReadOnly Property Message_Eq_Meterega_Quantity_Phase_Connecction_In_Type_Phase_Poles As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - O Pólo do equipamento medidor está incompatível com " &
                        "a  quantidade de fases de conexão da unidade consumidora"
        End Get
    End Property

    ''' <summary>
    ''' Compares the meter's connection phase with the connection phases of the structures at the
    ''' notable point.
    ''' </summary>
    Public ReadOnly Property Message_Eq_Meterage_Phase_Connection_Structure As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A fase de conexão do equipamento medidor está incompatível com " &
                        "as fases de conexão das estruturas do ponto notável"
        End Get
    End Property
    Public ReadOnly Property Message_Not_Eq_Meterage_Unity_Consumer As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - Este equipamento medidor está diferente ao atual na unidade consumidora"
        End Get
    End Property

    ''' <summary>
    ''' Reports a date that falls outside the patrimony period.
    ''' </summary>
    Public ReadOnly Property Message_Dmv_Period_Date_Patrimony As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A data informada está fora do período do patrimônio"
        End Get
    End Property

    ''' <summary>
    ''' Gives multi-paragraph guidance. Doubled vbNewLine inserts blank lines between the menu path
    ''' and the numbered steps for linking the system user to a collaborator record.
    ''' </summary>
    Public ReadOnly Property Message_Register_Collaborator As String
        Get
            Return "Para realizar movimentação é necessário que seu usuário do sistema esteja vinculado em um colaborador!" & vbNewLine &
            vbNewLine &
            "Para vincular acesse o menu " & vbNewLine &
            "Operação ->> Auxiliar ->> Colaborador." & vbNewLine &
            vbNewLine &
            "Na tela de cadastro do colaborador " & vbNewLine &
            vbNewLine &
            "1) Localize ou cadastre o colaborar." & vbNewLine &
            "2) Digite o código do seu usuário no campo referente."
        End Get
    End Property

    ''' <summary>
    ''' Gives a generic permission refusal with no detail about which action was denied.
    ''' </summary>
    Public ReadOnly Property Message_Mov_Acess_Profile_Denied As String
        Get
            Return "Você não tem permissão." & vbNewLine &
                   "Verifique com o administrador."
        End Get
    End Property

#End Region
    ''' <summary>
    ''' The three transformer phase texts build on each other: the primary phase is checked against
    ''' the transformer type, the secondary also against the primary, and the tertiary against the
    ''' earlier phases.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Phase_Primary_Type_Transformer As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A fase primária declarada não condiz com o tipo do transformador"
        End Get
    End Property

    Public ReadOnly Property Message_Rule_Phase_Secondary_Type_Transformer As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A fase secundária declarada não condiz com o tipo do transformador e com a fase primária"
        End Get
    End Property

    Public ReadOnly Property Message_Rule_Phase_Tertiary_Type_Transformer As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                        " - A fase terciária declarada não condiz com o tipo do transformador e com as fases primária e terciária"
        End Get
    End Property

#Region "Instalação de Segmentos"
    ''' <summary>
    ''' Maps a required situation id to the text naming that situation for a low voltage segment.
    ''' Select Case takes the first Case whose constant equals the Double id. An id matching none of
    ''' the five constants returns an empty string, the same value the selector above uses for no
    ''' message.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Segment_Lower_Voltage_Situation(ByVal Id As Double) As String
        Get
            Select Case Id
                Case Id_Segment_Lower_Voltage_Situation_Construction
                    Return "O segmento de baixa tensão precisa estar em situação de obras"
                Case Id_Segment_Lower_Voltage_Situation_Deactive
                    Return "O segmwnto de baixa tensão precisa estar em situação desativado"
                Case Id_Segment_Lower_Voltage_Situation_Installed
                    Return "O segmento de baixa tensão precisa estar em situação instalado"
                Case Id_Segment_Lower_Voltage_Situation_Project
                    Return "O segmento de baixa tensão precisa estar em situação de projeto"
                Case Id_Segment_Lower_Voltage_Situation_Retired
                    Return "O segmento de baixa tensão precisa estar em situação returado"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Applies the same mapping to medium voltage segments, with the same five situations and the
    ''' same empty string fallback.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Segment_Medium_Voltage_Situation(ByVal Id As Double) As String
        Get
            Select Case Id
                Case Id_Segment_Medium_Voltage_Situation_Construction
                    Return "O segmento de média tensão precisa estar em situação de obras"
                Case Id_Segment_Medium_Voltage_Situation_Deactive
                    Return "O segmwnto de média tensão precisa estar em situação desativado"
                Case Id_Segment_Medium_Voltage_Situation_Installed
                    Return "O segmento de média tensão precisa estar em situação instalado"
                Case Id_Segment_Medium_Voltage_Situation_Project
                    Return "O segmento de média tensão precisa estar em situação de projeto"
                Case Id_Segment_Medium_Voltage_Situation_Retired
                    Return "O segmento de média tensão precisa estar em situação returado"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

#End Region

#Region "Instalação de Pontos Notáveis"
    ''' <summary>
    ''' Covers notable points; the Cases list the situations in a different order, which matters
    ''' only if two constants share a value, since the first match wins.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Notable_Point_Situation(ByVal Id As Double) As String
        Get
            Select Case Id
                Case Id_Notable_Point_Situation_Construction
                    Return "O ponto notável precisa estar em situação de obras"
                Case Id_Notable_Point_Situation_Project
                    Return "O ponto notável precisa estar em situação de projeto"
                Case Id_Notable_Point_Situation_Installed
                    Return "O ponto notável precisa estar em situação instalado"
                Case Id_Notable_Point_Situation_Deactive
                    Return "O ponto notável precisa estar em situação desativado"
                Case Id_Notable_Point_Situation_Retired
                    Return "O ponto notável precisa estar em situação retirado"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
#End Region

#Region "Instalação de Unidades Consumidoras"
    ''' <summary>
    ''' Covers consumer unit situations (on, off, disabled, suspended and temporarily off), with an
    ''' empty string for any other id.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Unity_Consumer_Situation(ByVal Id As Double) As String
        Get
            Select Case Id
                Case Id_Un_Consumer_Situation_Turn_On
                    Return "A unidade consumidora precisa estar em situação ligada"
                Case Id_Un_Consumer_Situation_Turn_Off
                    Return "A unidade consumidora precisa estar em situação desligada"
                Case Id_Un_Consumer_Situation_Disable
                    Return "A unidade consumidora precisa estar em situação desativada"
                Case Id_Un_Consumer_Situation_Suspend
                    Return "A unidade consumidora precisa estar em situação suspensa"
                Case Id_Un_Consumer_Situation_Temporarily_Off
                    Return "A unidade consumidora precisa estar em situação temporariamente desligado"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Position is a separate axis from situation: in network, construction, project, pending
    ''' pointing or out of network. Unknown ids give an empty string.
    ''' </summary>
    Public ReadOnly Property Message_Rule_Unity_Consumer_Position(ByVal Id As Double) As String
        Get
            Select Case Id
                Case Id_Un_Consumer_Position_In_Turn_On
                    Return "A unidade consumidora precisa estar na posição em rede"
                Case Id_Un_Consumer_Position_Construction
                    Return "A unidade consumidora precisa estar na posição em obras"
                Case Id_Un_Consumer_Position_Project
                    Return "A unidade consumidora precisa estar na posição em projeto"
                Case Id_Un_Consumer_Position_Pending_Point
                    Return "A unidade consumidora precisa estar na posição pendente de apontamento"
                Case Id_Un_Consumer_Position_In_Turn_Off
                    Return "A unidade consumidora precisa estar na posição fora da rede"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

#End Region

#Region "Instalação de Equipamentos"
    ''' <summary>
    ''' Reports a serial number already used by another equipment.
    ''' </summary>
    Public ReadOnly Property Message_Eq_Transformer_Nr_Serie_Exists As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                   "O número de série deste equipamento já está sendo utilizado em outro equipamento"
        End Get
    End Property

#End Region

#Region "Patrimônio Movimentação "
    ''' <summary>
    ''' The two patrimony notices open with an information heading rather than the incompatibility
    ''' heading used elsewhere.
    ''' </summary>
    Public ReadOnly Property Message_Exists_Movto_Call_Extension_Dmv_Pat As String
        Get
            Return "Informação:" & vbNewLine &
                   "Já existe uma movimentação deste ramal no patrimônio"
        End Get
    End Property
    Public ReadOnly Property Message_Service_Orden_Not_Conclude As String
        Get
            Return "Informação:" & vbNewLine &
                   "Ordem de serviço não concluída e ou não aprovada!"
        End Get
    End Property

    ''' <summary>
    ''' The material checks come in pairs. This and the requisition variant report a material absent
    ''' from the report or the requisition, and the two below report that the document itself was
    ''' not given.
    ''' </summary>
    Public ReadOnly Property Message_IsValid_Id_Material_Report As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                   "O material informado, não existe no laudo"
        End Get
    End Property

    Public ReadOnly Property Message_IsValid_Id_Material_Out As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                   "O material informado, não existe na requisição"
        End Get
    End Property

    Public ReadOnly Property Message_Not_Informed_Report As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                   "O laudo não foi informado"
        End Get
    End Property
    Public ReadOnly Property Message_Not_Informed_Out As String
        Get
            Return "Verifique a incompatibilidade:" & vbNewLine &
                   "A requisição não foi informado"
        End Get
    End Property
#End Region

End Module
