' Looks up single values from the network database, such as switch and transformer ids, region,
' situation and phase counts, coordinate pairs and duplicate-position flags. Each function builds
' a SQL WHERE clause from its arguments. Single values go through Get_Value_Field_Table, while
' coordinate pairs and existence checks go through Query_Consult into an ADODB recordset. Segment
' lookups test both ends of a segment against a notable point, optionally narrowed by position,
' and the transformer lookup falls back across three views in turn. No state is kept between
' calls.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query

#Region "Pesquisa Um Transformador Entre Dois Pontos"
    ''' <summary>
    ''' Tries three views in order and stops at the first non-zero transformer id: low-voltage
    ''' segments, then the CO_View_Ramal_Ligacao view, then the transformer view itself. All three
    ''' are restricted to the given substation and feeder.
    ''' </summary>
    Public Function Get_Id_Un_Transformer_In_Notable_Point(ByVal Id_Notable_Point As Long, ByVal Position As Integer, ByVal Id_Substation As Long, ByVal Id_Feeder As Long) As Long
        Dim R_Value As Long = 0
        ' A segment has two ends, so the point may sit in either the _1 or the _2 column. A
        ' Position of 0 or less drops the position filter and matches any position. For example,
        ' point 57 with position 2 gives "((…_1 = 57 AND `…_1` = 2) OR (…_2 = 57 AND `…_2` = 2))".
        R_Value = Get_Value_Field_Table(CO_Column_Id_Un_Transformador, CO_View_Segmento_Baixa_Tensao, CO_Column_Id_Subestacao & " = " & Id_Substation & " AND " & CO_Column_Id_Alimentador & " = " & Id_Feeder & " AND ((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & IIf(Position > 0, " AND `" & CO_Column_Posicao_1 & "` = " & Position, "") & ")" & " OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & IIf(Position > 0, " AND `" & CO_Column_Posicao_2 & "` = " & Position, "") & "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)
        ' A result of 0 is read as "not found", so the next view is only queried when the previous
        ' one returned 0.
        If R_Value = 0 Then
            R_Value = Get_Value_Field_Table(CO_Column_Id_Un_Transformador, CO_View_Ramal_Ligacao, CO_Column_Id_Subestacao & " = " & Id_Substation & " AND " & CO_Column_Id_Alimentador & " = " & Id_Feeder & " AND ((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & IIf(Position > 0, " AND `" & CO_Column_Posicao_1 & "` = " & Position, "") & ")" & " OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & IIf(Position > 0, " AND `" & CO_Column_Posicao_2 & "` = " & Position, "") & "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)
        End If
        If R_Value = 0 Then
            ' The transformer view has a single notable point and position column, and its own
            ' `id` is the transformer id, so only one condition group is built here.
            R_Value = Get_Value_Field_Table("`id`", CO_View_Un_Transformador, CO_Column_Id_Subestacao & " = " & Id_Substation & " AND " & CO_Column_Id_Alimentador & " = " & Id_Feeder & " AND (" & CO_Column_Id_Ponto_Notavel & " = " & Id_Notable_Point & IIf(Position > 0, " AND `" & CO_Column_Posicao & "` = " & Position, "") & ")", 0, Clas_Main.Integracao.BD_Falcon, False, True)
        End If
        Return R_Value
    End Function
#End Region

#Region "Pesquisa a chave a montante se há algum transformador"
    ''' <summary>
    ''' Finds the switch of the medium-voltage segment that ends at the transformer's notable point
    ''' and position, within the given substation and feeder.
    ''' </summary>
    Public Function Get_Id_Un_Seccionador_In_Un_Transformer(ByVal Id_Unity_Transformer As Long, ByVal Id_Substation As Long, ByVal Id_Feeder As Long) As Long
        Dim R_Value As Long = 0
        Dim Id_Notable_Point As Long = 0
        Dim Position As Integer = 0
        ' The notable point and the position are read from the same transformer row in two
        ' separate queries, and both feed the segment filter below.
        Id_Notable_Point = Get_Value_Field_Table(CO_Column_Id_Ponto_Notavel, CO_View_Un_Transformador, " `id` = " & Id_Unity_Transformer, 0, Clas_Main.Integracao.BD_Falcon, False, True)
        Position = Get_Value_Field_Table("`posicao`", CO_View_Un_Transformador, " `id` = " & Id_Unity_Transformer, 0, Clas_Main.Integracao.BD_Falcon, False, True)
        ' Unlike the other segment lookups, the position condition is always added here, even when
        ' Position is 0. It uses the literal `posicao_1`/`posicao_2` columns rather than the
        ' constants.
        R_Value = Get_Value_Field_Table(CO_Column_Id_Un_Seccionador, CO_View_Segmento_Media_Tensao, CO_Column_Id_Subestacao & " = " & Id_Substation & " AND " & CO_Column_Id_Alimentador & " = " & Id_Feeder & " AND ((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & " AND `posicao_1` = " & Position & ") OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & " AND `posicao_2` = " & Position & "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)
        Return R_Value
    End Function
#End Region

#Region "Pesquisa Uma chave media em um ponto notável em duas possições"
    ''' <summary>
    ''' Uses the same two-ended point and position filter as the transformer lookup, with Position
    ''' of 0 or less meaning any position. It queries only the medium-voltage segment view and
    ''' returns its switch id.
    ''' </summary>
    Public Function Get_Id_Un_Seccionador_In_Segment_Medium_Voltage_In_Notable_Point(ByVal Id_Notable_Point As Long, ByVal Position As Integer, ByVal Id_Substation As Long, ByVal Id_Feeder As Long) As Long
        Dim R_Value As Long = 0
        R_Value = Get_Value_Field_Table(CO_Column_Id_Un_Seccionador, CO_View_Segmento_Media_Tensao, CO_Column_Id_Subestacao & " = " & Id_Substation & " AND " & CO_Column_Id_Alimentador & " = " & Id_Feeder & " AND ((" & CO_Column_Id_Ponto_Notavel_1 & " = " & Id_Notable_Point & IIf(Position > 0, " AND `" & CO_Column_Posicao_1 & "` = " & Position, "") & ")" & " OR (" & CO_Column_Id_Ponto_Notavel_2 & " = " & Id_Notable_Point & IIf(Position > 0, " AND `" & CO_Column_Posicao_2 & "` = " & Position, "") & "))", 0, Clas_Main.Integracao.BD_Falcon, False, True)
        Return R_Value
    End Function
#End Region

#Region "Obter a região de um ponto notável"
    Public Function Get_Id_Region_Notable_Point(ByVal Id As Long) As Long
        Return Get_Value_Field_Table(CO_Column_Id_Regiao, CO_Table_Ponto_Notavel, "`id` = " & Id, 0, Clas_Main.Integracao.BD_Falcon, False, True)
    End Function
#End Region

#Region "Pega O Tipo de Instalação Optimo Para Um Determinado Ponto Notável"
    ''' <summary>
    ''' The owner table name is lowercased and stripped of backticks, and its backslashes and single
    ''' quotes are doubled, before it is placed inside quotes. For example, "`Poste`" becomes
    ''' 'poste'. This lookup passes 1 where the others pass 0, and it works in Double rather than
    ''' Long.
    ''' </summary>
    Public Function Get_Id_Rule_Region_Type_Install(ByVal Table_Name As String, ByVal Id_Region As Double) As Double
        Return Get_Value_Field_Table("id_type_install", "rule_region_type_install", "table_name_owner = '" & Table_Name.ToLower.Replace("`", "").Replace("\", "\\").Replace("'", "''") & "' AND `id_region` = " & Id_Region, 1, Clas_Main.Integracao.BD_Falcon, False, False)
    End Function
#End Region

#Region "Obter o número de fases de um dado TextBox"
    ''' <summary>
    ''' The TextBox's Name chooses the table, through Normalize_Table_Name, and its Text gives the
    ''' row id. Any sender that is not a TextBox returns 0 without a query.
    ''' </summary>
    Public Function Get_Number_Phases(ByRef sender As Object) As Integer
        If TypeOf (sender) Is TextBox Then
            ' Non-numeric text such as "" or "abc" becomes "id = 0". sender is Object, so .Name
            ' and .Text are resolved late at run time.
            Return Get_Value_Field_Table("`qt_fases`", "`" & Normalize_Table_Name(sender.Name.ToString) & "`", "id = " & IIf(IsNumeric(sender.Text), sender.Text, 0), 0, Clas_Main.Integracao.BD_Falcon, False, False)
        Else
            Return 0
        End If
    End Function
#End Region

#Region "Obter o número de fios de um dado TextBox"
    ''' <summary>
    ''' Mirrors Get_Number_Phases but reads `qt_fios`. It uses the same table-from-Name and
    ''' id-from-Text rule, and returns 0 for a sender that is not a TextBox.
    ''' </summary>
    Public Function Get_Number_Strip(ByRef sender As Object) As Integer
        If TypeOf (sender) Is TextBox Then
            Return Get_Value_Field_Table("`qt_fios`", "`" & Normalize_Table_Name(sender.Name.ToString) & "`", "id = " & IIf(IsNumeric(sender.Text), sender.Text, 0), 0, Clas_Main.Integracao.BD_Falcon, False, False)
        Else
            Return 0
        End If
    End Function
#End Region

#Region "Obter as coordenadas de um logradouro"
    ''' <summary>
    ''' Returns a two-element array with X at index 0 and Y at index 1, taken from the first
    ''' consumer unit found on the given street id. Both stay 0 when no row matches, the query
    ''' fails, or a field is NULL.
    ''' </summary>
    Public Function Get_NoX_NoY_Andress_Un_Consumidor(ByVal Id As Long) As Double()
        Dim R_Value(1) As Double
        Dim Rst_Temp As New ADODB.Recordset
        ' Backticks are removed from the database and view names before they are wrapped in
        ' backticks again. LIMIT 0, 1 keeps only one row even when many units share the street.
        Dim Sql As String = "SELECT `f_nox`, `f_noy`" & _
                            "   FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_View_Un_Consumidor.Replace("`", "") & "`" & _
                            " WHERE `id_logradouro` = " & Id & _
                            " LIMIT 0, 1"
        Try
            If Query_Consult(Sql, Rst_Temp, Ent_Main) Then
                With Rst_Temp
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            R_Value(0) = IIf(IsDBNull(.Fields("f_nox").Value), 0, .Fields("f_nox").Value)
                            R_Value(1) = IIf(IsDBNull(.Fields("f_noy").Value), 0, .Fields("f_noy").Value)
                        End If
                        ' The recordset is closed only when it was opened. Clearing the reference
                        ' in Finally still runs after the Return inside Try.
                        .Close()
                    End If
                End With
            End If
            Return R_Value
        Finally
            Rst_Temp = Nothing
        End Try
    End Function
#End Region

#Region "Obter as coordenadas de um Ponto notável"
    ''' <summary>
    ''' Reads `r_nox`/`r_noy` of one notable point by id into a two-element array, X then Y. Both
    ''' stay 0 for a missing row or NULL values.
    ''' </summary>
    Public Function Get_NoX_NoY_Notable_Point(ByVal Id As Long) As Double()
        Dim R_Value(1) As Double
        Dim Rst_Temp As New ADODB.Recordset
        Dim Sql As String = "SELECT `r_nox`, `r_noy`" & _
                            "   FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel.Replace("`", "") & "`" & _
                            " WHERE `id` = " & Id
        Try
            If Query_Consult(Sql, Rst_Temp, Ent_Main) Then
                With Rst_Temp
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            R_Value(0) = IIf(IsDBNull(.Fields("r_nox").Value), 0, .Fields("r_nox").Value)
                            R_Value(1) = IIf(IsDBNull(.Fields("r_noy").Value), 0, .Fields("r_noy").Value)
                        End If
                        .Close()
                    End If
                End With
            End If
            Return R_Value
        Finally
            Rst_Temp = Nothing
        End Try
    End Function
#End Region

#Region "Obter a situação do ramal de ligação"
    Public Function Get_Call_Extension_Situation(ByVal Id As Long) As Long
        Return Get_Value_Field_Table(CO_Column_Id_Situacao_Ramal_Ligacao, CO_Table_Ramal_Ligacao, "`id` = " & Id, 0, Clas_Main.Integracao.BD_Falcon, False, False)
    End Function
#End Region

#Region "Obter a situação do Equipamento de Medição"
    Public Function Get_Eq_Meterage_Situation(ByVal Id As Long) As Long
        Return Get_Value_Field_Table(CO_Column_Id_Situacao_Eq_Medidor, CO_Table_Eq_Medidor, "`id` = " & Id, 0, Clas_Main.Integracao.BD_Falcon, False, False)
    End Function
#End Region

#Region "Obter a conexão de fases"
    Public Function Get_Id_Type_Phase_Connection_In_Poles(ByVal Id_Type_Phase_Poles As Long) As Long
        ' Fixed mapping from a pole phase type to a phase connection id: 1 gives 13, 2 gives 4,
        ' and any other value, including 0 or negative numbers, gives 2.
        Select Case Id_Type_Phase_Poles
            Case 1
                Return 13
            Case 2
                Return 4
            Case Else
                Return 2
        End Select
    End Function
#End Region

#Region "Obter o 'id_situacao' de uma Unidade Consumidora"
    Public Function Get_Un_Consumer_Situation(ByVal Id As Long) As Long
        Return Get_Value_Field_Table(CO_Column_Id_Situacao_Un_Consumidor, CO_Table_Un_Consumidor, "`id` = " & Id, 0, Clas_Main.Integracao.BD_Falcon, False, False)
    End Function
#End Region

#Region "Obter Tabela da tabela da camada desenhada"
    Public Function Get_Table_Layer_Cnf_Layer(ByVal Id As Long) As String
        ' Returns the name of the table behind a configured layer. Here the fallback argument is
        ' an empty string rather than 0, matching the String result.
        Return Get_Value_Field_Table("`table_layer`", CO_Table_Cnf_Layer, "`id` = " & Id, "", Clas_Main.Integracao.BD_Falcon, False, True)
    End Function
#End Region

#Region "----------------------< Valições de Existência das Coordenadas >-----------------------"
    ''' <summary>
    ''' Returns True when some other notable point already sits at exactly these coordinates. An Id
    ''' above 0 excludes that record itself, so editing a point does not flag its own position,
    ''' while an Id of 0 or less checks every row.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Notable_Point(ByVal Id As Long, ByVal R_NoX As Double, ByVal R_NoY As Double) As Boolean
        Dim R_Value As Boolean = False
        Dim Sql As String = String.Empty
        Dim Rst_Temp As New ADODB.Recordset
        Try
            ' Coordinates are formatted by Clas_Main.Set_Double_MySql and compared with plain
            ' equality, so only an exact match of the stored values counts.
            Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel.Replace("`", "") & "` WHERE `r_nox` = " & Clas_Main.Set_Double_MySql(R_NoX) & "   AND `r_noy` = " & Clas_Main.Set_Double_MySql(R_NoY) & IIf(Id > 0, "   AND `id` <> " & Id, "")
            If Query_Consult(Sql, Rst_Temp, Ent_Main) Then
                With Rst_Temp
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        ' Any row counts as a clash. A failed query or a recordset that is not
                        ' open leaves the result False.
                        R_Value = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
            Return R_Value
        Finally
            Rst_Temp = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same check as Valid_NoX_NoY_Exists_Notable_Point, but against the
    ''' CO_Table_Ponto_Notavel_Protecoes table, with the same exclusion of the record's own Id when
    ''' it is above 0.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Notable_Point_Protect(ByVal Id As Long, ByVal R_NoX As Double, ByVal R_NoY As Double) As Boolean
        Dim R_Value As Boolean = False
        Dim Sql As String = String.Empty
        Dim Rst_Temp As New ADODB.Recordset
        Try
            Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Notavel_Protecoes.Replace("`", "") & "` WHERE `r_nox` = " & Clas_Main.Set_Double_MySql(R_NoX) & "   AND `r_noy` = " & Clas_Main.Set_Double_MySql(R_NoY) & IIf(Id > 0, "   AND `id` <> " & Id, "")
            If Query_Consult(Sql, Rst_Temp, Ent_Main) Then
                With Rst_Temp
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        R_Value = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
            Return R_Value
        Finally
            Rst_Temp = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Duplicate-position check for lighting points. These rows store coordinates in
    ''' `f_nox`/`f_noy` instead of the `r_` columns used by notable points.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Point_Lighting(ByVal Id As Long, ByVal F_NoX As Double, ByVal F_NoY As Double) As Boolean
        Dim R_Value As Boolean = False
        Dim Sql As String = String.Empty
        Dim Rst_Temp As New ADODB.Recordset
        Try
            Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Ponto_Iluminacao.Replace("`", "") & "` WHERE `f_nox` = " & Clas_Main.Set_Double_MySql(F_NoX) & "   AND `f_noy` = " & Clas_Main.Set_Double_MySql(F_NoY) & IIf(Id > 0, "   AND `id` <> " & Id, "")
            If Query_Consult(Sql, Rst_Temp, Ent_Main) Then
                With Rst_Temp
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        R_Value = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
            Return R_Value
        Finally
            Rst_Temp = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Duplicate-position check for transformer units on `f_nox`/`f_noy`. An Id above 0 leaves the
    ''' unit itself out of the match.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Unit_Transformer(ByVal Id As Long, ByVal F_NoX As Double, ByVal F_NoY As Double) As Boolean
        Dim R_Value As Boolean = False
        Dim Sql As String = String.Empty
        Dim Rst_Temp As New ADODB.Recordset
        Try
            Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Transformador.Replace("`", "") & "` WHERE `f_nox` = " & Clas_Main.Set_Double_MySql(F_NoX) & "   AND `f_noy` = " & Clas_Main.Set_Double_MySql(F_NoY) & IIf(Id > 0, "   AND `id` <> " & Id, "")
            If Query_Consult(Sql, Rst_Temp, Ent_Main) Then
                With Rst_Temp
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        R_Value = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
            Return R_Value
        Finally
            Rst_Temp = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Duplicate-position check for reactive compensator units. It follows the same exclusion and
    ''' exact-match rules as the other Valid_NoX_NoY functions.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Unit_Compensator_Reactive(ByVal Id As Long, ByVal F_NoX As Double, ByVal F_NoY As Double) As Boolean
        Dim R_Value As Boolean = False
        Dim Sql As String = String.Empty
        Dim Rst_Temp As New ADODB.Recordset
        Try
            Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Compensador_Reativo.Replace("`", "") & "` WHERE `f_nox` = " & Clas_Main.Set_Double_MySql(F_NoX) & "   AND `f_noy` = " & Clas_Main.Set_Double_MySql(F_NoY) & IIf(Id > 0, "   AND `id` <> " & Id, "")
            If Query_Consult(Sql, Rst_Temp, Ent_Main) Then
                With Rst_Temp
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        R_Value = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
            Return R_Value
        Finally
            Rst_Temp = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Duplicate-position check for consumer units. A False result means either that no other unit
    ''' has these coordinates or that the query could not be run.
    ''' </summary>
    Public Function Valid_NoX_NoY_Exists_Unit_Consumer(ByVal Id As Long, ByVal F_NoX As Double, ByVal F_NoY As Double) As Boolean
        Dim R_Value As Boolean = False
        Dim Sql As String = String.Empty
        Dim Rst_Temp As New ADODB.Recordset
        Try
            Sql = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Consumidor.Replace("`", "") & "` WHERE `f_nox` = " & Clas_Main.Set_Double_MySql(F_NoX) & "   AND `f_noy` = " & Clas_Main.Set_Double_MySql(F_NoY) & IIf(Id > 0, "   AND `id` <> " & Id, "")
            If Query_Consult(Sql, Rst_Temp, Ent_Main) Then
                With Rst_Temp
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        R_Value = .RecordCount > 0
                        .Close()
                    End If
                End With
            End If
            Return R_Value
        Finally
            Rst_Temp = Nothing
        End Try
    End Function
#End Region

End Module
