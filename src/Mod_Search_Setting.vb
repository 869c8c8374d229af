' Keeps an in-memory copy of the search_setting table and answers per-column questions from it.
' Init_Search_Setting fills Table_Search_Setting through Load_Search_Setting, which reads every
' row once over ADODB; the other functions read only that list, filtering it with FindAll, so
' Init_Search_Setting has to run first or they return their empty, zero or False defaults. Lookups
' match on schema and table and, for the single-column functions, on the exact column name,
' deriving a schema from Clas_MySQL and Clas_Main when none is given. The two list builders join
' matching column names with commas, optionally prefixed with each row's Object_Type and, for
' address columns, rewritten with an inserted cep_ segment.
Imports Falcon_Sup

Public Module Mod_Search_Setting

    'Armazena as Configuração de Pesquisa do Objeto
    Public Table_Search_Setting As New List(Of Clas_Search_Setting)

    ''' <summary>
    ''' SS_All to SS_Combo_Filter are the Type_Valid selector codes 0 to 7 read by
    ''' Get_Columns_Name_Table_Name; SS_All applies no flag filter, so every configured column of
    ''' the table is returned.
    ''' </summary>
    Public ReadOnly Property SS_All As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Tem coluna em combinação de Filtro
    ''' </summary>
    Public ReadOnly Property SS_Filter As Integer
        Get
            ' Selects rows whose Fields_Filter is True.
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Visualizado no Grid com Aliamento e tamanho das Colunas incluido busca para relatórios
    ''' </summary>
    Public ReadOnly Property SS_Visible_Grid As Integer
        Get
            ' Selects rows whose Fields_Visible_Grid is True.
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' Code 3 selects rows whose Fields_Visible_Search is True; codes 4 to 7 below select on
    ''' Fields_Control, Fields_Required, Fields_Dependency and Combo_Filter, in that order.
    ''' </summary>
    Public ReadOnly Property SS_Visible_Search As Integer
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property SS_Control As Integer
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property SS_Required As Integer
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property SS_Dependency As Integer
        Get
            Return 6
        End Get
    End Property

    Public ReadOnly Property SS_Combo_Filter As Integer
        Get
            Return 7
        End Get
    End Property

    ''' <summary>
    ''' Inicializa o Carregamento das Configurações de Busca
    ''' </summary>
    Public Sub Init_Search_Setting()

        ' Replaces the whole cached list in one assignment. When reading fails Load_Search_Setting
        ' returns Nothing, so Table_Search_Setting becomes Nothing; every lookup below checks for
        ' that and falls back to its default. The returned object is the List built inside
        ' Load_Search_Setting, which is what lets it be stored in the List-typed field.
        Table_Search_Setting = Load_Search_Setting()

    End Sub

    ''' <summary>
    ''' Carrega a Configurações de Busca
    ''' </summary>
    Public Function Load_Search_Setting() As IEnumerable(Of Clas_Search_Setting)

        ' Per-row holders; each one is overwritten for every record before the constructor call,
        ' so no value carries over from the previous row.
        Dim s_Schema_Name As String = String.Empty
        Dim bo_Prefix As Boolean = False
        Dim s_Table_Name As String = String.Empty
        Dim s_Coluns_Name As String = String.Empty
        Dim s_Coluns_Friend As String = String.Empty
        Dim s_Type As String = String.Empty
        Dim s_Alignment As String = String.Empty
        Dim bo_Filter As Boolean = False
        Dim i_Order As Integer = 0
        Dim bo_Visible_Grid As Boolean = False
        Dim bo_Visible_Search As Boolean = False
        Dim bo_Control As Boolean = False
        Dim bo_Required As Boolean = False
        Dim bo_Dependency As Boolean = False
        Dim bo_Combo_Filter As Boolean = False

        ' Rows come back grouped by schema and table and, inside a table, by order then id. That
        ' order carries into every FindAll result: it sets the sequence of names in the comma
        ' lists, and the single-value getters keep the last matching row in this order.
        Dim s_SQL As String = "SELECT * " &
                         "FROM " & Clas_MySQL.MySql_Schema_Name & ".`search_setting` " &
                         "ORDER BY `schema_name` ASC, `table_name` ASC, `order` ASC, `id` ASC"

        Dim My_Recordset As New ADODB.Recordset
        Dim ls_Result As New List(Of Clas_Search_Setting)

        Try

            ' The recordset is read only when Query_Consult returns True; a False result, a closed
            ' recordset or zero rows all yield an empty list rather than Nothing.
            If Clas_MySQL.Query_Consult(s_SQL, My_Recordset, True, True) Then

                With My_Recordset

                    If .State = ADODB.ObjectStateEnum.adStateOpen Then

                        If .RecordCount > 0 Then

                            Do While Not .EOF

                                ' IIf evaluates both arguments, so each field value is read even
                                ' when it is DBNull; NULL text columns become empty strings, NULL
                                ' flags become False, and other values are converted implicitly to
                                ' the holder's type.
                                s_Schema_Name = IIf(IsDBNull(.Fields("schema_name").Value), "", .Fields("schema_name").Value)
                                bo_Prefix = IIf(IsDBNull(.Fields("prefix").Value), False, .Fields("prefix").Value)
                                s_Table_Name = IIf(IsDBNull(.Fields("table_name").Value), "", .Fields("table_name").Value)
                                s_Coluns_Name = IIf(IsDBNull(.Fields("column_name").Value), "", .Fields("column_name").Value)
                                s_Coluns_Friend = IIf(IsDBNull(.Fields("column_friend").Value), "", .Fields("column_friend").Value)
                                s_Type = IIf(IsDBNull(.Fields("type").Value), "", .Fields("type").Value)
                                s_Alignment = IIf(IsDBNull(.Fields("alignment").Value), "", .Fields("alignment").Value)
                                bo_Filter = IIf(IsDBNull(.Fields("filter").Value), False, .Fields("filter").Value)
                                ' A NULL order becomes 0, the same value Get_Ordinal_Position
                                ' returns when no row matches at all.
                                i_Order = IIf(IsDBNull(.Fields("order").Value), 0, .Fields("order").Value)
                                bo_Visible_Grid = IIf(IsDBNull(.Fields("visible_grid").Value), False, .Fields("visible_grid").Value)
                                bo_Visible_Search = IIf(IsDBNull(.Fields("visible_search").Value), False, .Fields("visible_search").Value)
                                bo_Control = IIf(IsDBNull(.Fields("control").Value), False, .Fields("control").Value)
                                bo_Required = IIf(IsDBNull(.Fields("required").Value), False, .Fields("required").Value)
                                bo_Dependency = IIf(IsDBNull(.Fields("dependency").Value), False, .Fields("dependency").Value)
                                bo_Combo_Filter = IIf(IsDBNull(.Fields("combo_filter").Value), False, .Fields("combo_filter").Value)


                                ' Arguments are positional and most are Booleans, so swapping two
                                ' here would silently move a flag onto the wrong property without
                                ' a type error.
                                ls_Result.Add(New Clas_Search_Setting(s_Schema_Name, bo_Prefix, s_Table_Name, s_Coluns_Name, s_Coluns_Friend, s_Type, s_Alignment,
                                                                       bo_Filter, i_Order, bo_Visible_Grid, bo_Visible_Search,
                                                                       bo_Control, bo_Required, bo_Dependency, bo_Combo_Filter))

                                ' Without MoveNext the loop never reaches EOF.
                                .MoveNext()

                            Loop

                        End If

                        ' Closed only when it was open; the Finally block just drops the
                        ' reference.
                        .Close()

                    End If

                End With

            End If

            Load_Search_Setting = ls_Result

        Catch ex As Exception

            ' Any exception while reading, including a column name that Fields cannot find,
            ' discards the partial list and returns Nothing instead.
            Load_Search_Setting = Nothing

        Finally

            My_Recordset = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Retorna os Campos de um Determinado Objeto, 
    ''' sendo condição o Schema do Objeto e o Nome da Tabela
    ''' </summary>
    ''' <param name="Table_Name">Nome da Tabela</param>
    ''' <param name="Type_Valid">Tipo de Validação
    ''' 0 - Todos 
    ''' 1 - Filtro 
    ''' 2 - Visualização Grid 
    ''' 3 - Visualização Busca
    ''' 4 - Controle
    ''' 5 - Requerido
    ''' 6 - Dependência
    ''' 7 - Combo Filtro</param>
    ''' <param name="Schema_Name">Opcional</param>
    Public Function Get_Columns_Name_Table_Name(ByVal Table_Name As String,
                                                Optional ByVal Type_Valid As Integer = 0,
                                                Optional ByVal Schema_Name As String = "",
                                                Optional ByVal Object_Type As Boolean = True,
                                                Optional ByVal Special_Andress As Boolean = True) As String

        Dim s_Colunas As String = ""

        ' A blank schema is derived: if MySql_Schema_Name contains Tables_Prefix the prefix alone
        ' is used, otherwise the full schema name. Stored rows must carry that exact value in
        ' schema_name to match; every lookup below repeats this rule.
        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        Dim ls_Resultado As List(Of Clas_Search_Setting) = Nothing

        If Table_Search_Setting IsNot Nothing Then

            ' Type_Valid must be one of the SS_ codes 0 to 7; any other value matches no Case, so
            ' ls_Resultado is still Nothing when the For Each starts.
            Select Case Type_Valid

                Case SS_All
                    ' The caller's table name loses its backticks and every cep_ occurrence, so
                    ' `cep_cidade` becomes cidade, while the stored Table_Name is compared
                    ' unchanged and case-sensitively.
                    ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", ""))

                Case SS_Filter
                    ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And p.Fields_Filter)

                Case SS_Visible_Grid
                    ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And p.Fields_Visible_Grid)

                Case SS_Visible_Search
                    ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And p.Fields_Visible_Search)

                Case SS_Control
                    ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And p.Fields_Control)

                Case SS_Required
                    ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And p.Fields_Required)

                Case SS_Dependency
                    ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And p.Fields_Dependency)

                Case SS_Combo_Filter
                    ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And p.Combo_Filter)

            End Select

            ' Names are appended in FindAll order; a comma goes in only once the accumulator holds
            ' something, giving a,b,c with no leading or trailing comma.
            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado

                If (Special_Andress) Then

                    ' Only these address columns are rewritten; the match ignores case because
                    ' Column_Name is lowercased first.
                    Select Case obj_Resultado.Column_Name.ToLower

                        Case "id_uf", "sg_uf", "ds_uf",
                             "id_cidade", "ds_cidade",
                             "id_distrito", "ds_distrito",
                             "id_bairro", "ds_bairro",
                             "id_logradouro", "ds_logradouro"

                            ' Reverses the name, splits it at the first underscore of the reversed
                            ' text (the last one of the original), inserts the reversed pec_ there
                            ' and reverses back, which puts cep_ before the final segment. For
                            ' id_cidade: reversed edadic_di, split after edadic_, giving
                            ' edadic_pec_di, reversed back id_cep_cidade. With Object_Type on, the
                            ' row's Object_Type and an underscore go in front.
                            s_Colunas &= IIf(s_Colunas.Trim <> "", ",", "") & IIf(Object_Type, obj_Resultado.Object_Type & "_", "") & StrReverse(Microsoft.VisualBasic.Left(StrReverse(obj_Resultado.Column_Name), InStr(1, StrReverse(obj_Resultado.Column_Name), "_", vbTextCompare)) & "pec_" & Mid(StrReverse(obj_Resultado.Column_Name), InStr(1, StrReverse(obj_Resultado.Column_Name), "_", vbTextCompare) + 1))

                        Case Else

                            ' When Schema_Name contains CO_Schema_Life, the column name gets an
                            ' underscore and CO_Schema_Life appended.
                            If Schema_Name.Contains(Clas_Objetos.CO_Schema_Life) Then
                                s_Colunas &= IIf(s_Colunas.Trim <> "", ",", "") & IIf(Object_Type, obj_Resultado.Object_Type & "_", "") & obj_Resultado.Column_Name & "_" & Clas_Objetos.CO_Schema_Life
                            Else
                                s_Colunas &= IIf(s_Colunas.Trim <> "", ",", "") & IIf(Object_Type, obj_Resultado.Object_Type & "_", "") & obj_Resultado.Column_Name
                            End If

                    End Select

                Else
                    ' With Special_Andress off, address columns are emitted unchanged and the
                    ' CO_Schema_Life suffix is not added either.
                    s_Colunas &= IIf(s_Colunas.Trim <> "", ",", "") & IIf(Object_Type, obj_Resultado.Object_Type & "_", "") & obj_Resultado.Column_Name
                End If


            Next
        End If

        ' s_Colunas is built only by concatenation, so this turns a whitespace-only result into
        ' String.Empty; no match yields an empty string, not Nothing.
        If s_Colunas.Trim.Length = 0 Then s_Colunas = String.Empty

        Return s_Colunas


    End Function

    ''' <summary>
    ''' Retorna a Coluna que tem Dependência com o Objeto, 
    ''' sendo condição o Schema do Objeto e o Nome da Tabela
    ''' </summary>
    ''' <param name="Table_Name">Nome da Tabela</param>
    ''' <param name="Sub_Table_Name">Nome da Sub-Tabela</param>
    ''' <param name="Schema_Name">Opcional</param>
    Public Function Get_Columns_Dependency(ByVal Table_Name As String,
                                           ByVal Sub_Table_Name As String,
                                           Optional ByVal Schema_Name As String = "",
                                           Optional ByVal Object_Type As Boolean = True,
                                           Optional ByVal Special_Andress As Boolean = True,
                                           Optional ByVal Restrict_Field As Boolean = False,
                                           Optional ByVal Column_Name As String = "") As String

        Dim s_Colunas As String = String.Empty

        If Schema_Name.Trim.Length = 0 Then
            ' Same schema derivation as in Get_Columns_Name_Table_Name.
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        Dim ls_Resultado As List(Of Clas_Search_Setting) = Nothing
        Dim li_Tipo = 0

        ' With the cache Nothing the function returns an empty string.
        If Table_Search_Setting IsNot Nothing Then

            If (Not (Restrict_Field)) Then
                ' Without Restrict_Field a column matches when its lowercased name contains the
                ' normalised sub-table name anywhere. Normalising removes backticks, lowercases,
                ' then removes cep_, so `CEP_Cidade` becomes cidade and matches both id_cidade and
                ' ds_cidade.
                ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And p.Column_Name.ToLower.Contains(Sub_Table_Name.Replace("`", "").ToLower.Replace("cep_", "")))
            Else

                ' With Restrict_Field the normalised sub-table name must end the lowercased column
                ' name, so cidade matches id_cidade but not cidade_origem.
                ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And Microsoft.VisualBasic.Right(p.Column_Name.ToLower, Sub_Table_Name.Replace("`", "").ToLower.Replace("cep_", "").Length) = Sub_Table_Name.Replace("`", "").ToLower.Replace("cep_", ""))

                ' First fallback: when nothing ends with the sub-table name and a Column_Name was
                ' given, columns whose lowercased names start with the normalised Column_Name are
                ' taken.
                If ls_Resultado.Count < 1 Then
                    If Column_Name.Trim.Length > 0 Then
                        ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And Microsoft.VisualBasic.Left(p.Column_Name.ToLower, Column_Name.Replace("`", "").ToLower.Replace("cep_", "").Length) = Column_Name.Replace("`", "").ToLower.Replace("cep_", ""))
                    End If
                End If

                ' Second fallback, tried whenever the list is still empty: columns that end with
                ' the normalised Column_Name. Right with a length of 0 returns an empty string, so
                ' with Column_Name empty every column of the table matches here.
                If ls_Resultado.Count < 1 Then
                    ls_Resultado = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("`", "").Replace("cep_", "") And Microsoft.VisualBasic.Right(p.Column_Name.ToLower, Column_Name.Replace("`", "").ToLower.Replace("cep_", "").Length) = Column_Name.Replace("`", "").ToLower.Replace("cep_", ""))
                End If

            End If


            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado

                ' Names containing id_antigo, compared case-sensitively, are never emitted,
                ' whichever branch below would have applied.
                If (Not (obj_Resultado.Column_Name.Contains("id_antigo"))) Then

                    If Special_Andress Then

                        ' Here the cep_ rewrite depends on the sub-table name, not on a fixed list
                        ' of column names as in Get_Columns_Name_Table_Name; the test ignores
                        ' case. The same reversal turns id_cidade into id_cep_cidade.
                        If Sub_Table_Name.ToLower.Contains("cep_") Then

                            s_Colunas &= IIf(s_Colunas.Trim <> "", ",", "") & IIf(Object_Type, obj_Resultado.Object_Type & "_", "") & StrReverse(Microsoft.VisualBasic.Left(StrReverse(obj_Resultado.Column_Name), InStr(1, StrReverse(obj_Resultado.Column_Name), "_", vbTextCompare)) & "pec_" & Mid(StrReverse(obj_Resultado.Column_Name), InStr(1, StrReverse(obj_Resultado.Column_Name), "_", vbTextCompare) + 1))

                        Else

                            If Column_Name.Trim.Length > 0 Then

                                ' When Column_Name contains txt_id, only rows that pass the
                                ' comparison below are emitted; the other matched rows are dropped
                                ' instead of being listed.
                                If (Column_Name.Trim.ToLower.Contains("txt_id")) Then
                                    ' Mid from position 4 drops the column's first three
                                    ' characters, so id_cidade becomes cidade; that must equal
                                    ' Column_Name with CO_TextBox_Id plus an underscore removed,
                                    ' compared case-insensitively, while Mid from 1 keeps the
                                    ' whole replaced string.
                                    If Mid(obj_Resultado.Column_Name, 4).ToLower = Mid(Replace(Column_Name, Clas_Objetos.CO_TextBox_Id & "_", "", , , CompareMethod.Text), 1).ToLower Then
                                        s_Colunas &= IIf(s_Colunas.Trim <> "", ",", "") & IIf(Object_Type, obj_Resultado.Object_Type & "_", "") & obj_Resultado.Column_Name
                                    End If
                                Else
                                    s_Colunas &= IIf(s_Colunas.Trim <> "", ",", "") & IIf(Object_Type, obj_Resultado.Object_Type & "_", "") & obj_Resultado.Column_Name
                                End If

                            Else
                                s_Colunas &= IIf(s_Colunas.Trim <> "", ",", "") & IIf(Object_Type, obj_Resultado.Object_Type & "_", "") & obj_Resultado.Column_Name
                            End If

                        End If

                    Else
                        s_Colunas &= IIf(s_Colunas.Trim <> "", ",", "") & IIf(Object_Type, obj_Resultado.Object_Type & "_", "") & obj_Resultado.Column_Name
                    End If

                End If


            Next
        End If

        ' No blank-to-empty step is needed: the accumulator starts as String.Empty and only grows,
        ' so no match still returns an empty string.
        Return s_Colunas

    End Function

    ''' <summary>
    ''' Retorna o Nome Amigável da Coluna
    ''' </summary>
    Public Function Get_Column_Friend(ByVal Table_Name As String, ByVal Column_Name As String,
                                      Optional ByVal Schema_Name As String = "") As String

        Dim s_Coluns_Friend As String = ""

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Unlike the list builders, only cep_ is stripped from the table name, not backticks,
            ' and the column name must match exactly and case-sensitively. If several rows match,
            ' the loop leaves the last one's Column_Friend in load order; with none the empty
            ' string is returned.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And p.Column_Name = Column_Name)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                s_Coluns_Friend = obj_Resultado.Column_Friend
            Next
        End If

        Return s_Coluns_Friend

    End Function

    ''' <summary>
    ''' Retorna o Tipo de Objeto da Coluna
    ''' </summary>
    Public Function Get_Object_Type(ByVal Table_Name As String, ByVal Column_Name As String,
                                    Optional ByVal Schema_Name As String = "") As String

        Dim s_Coluns_Name As String = ""

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Same exact-match lookup as Get_Column_Friend; the last matching row's Object_Type
            ' wins, and an empty string means no row matched.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And p.Column_Name = Column_Name)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                s_Coluns_Name = obj_Resultado.Object_Type
            Next
        End If

        Return s_Coluns_Name

    End Function

    ''' <summary>
    ''' Retorna a Orientação de Alinhamento de Conteutdo dentro do Campo com os Dados
    ''' </summary>
    Public Function Get_Alignment(ByVal Table_Name As String, ByVal Column_Name As String,
                                  Optional ByVal Schema_Name As String = "") As String

        Dim s_Fields_Alignment As String = ""

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Same exact-match lookup; an empty string means either no row or a NULL alignment,
            ' which the loader stored as an empty string.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And p.Column_Name = Column_Name)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                s_Fields_Alignment = obj_Resultado.Fields_Alignment
            Next
        End If

        Return s_Fields_Alignment

    End Function

    ''' <summary>
    ''' Ordem do Campo de Exibição dentro do Grid
    ''' </summary>
    Public Function Get_Ordinal_Position(ByVal Table_Name As String, ByVal Column_Name As String,
                                         Optional ByVal Schema_Name As String = "") As Integer

        Dim i_Fields_Order As Integer = 0

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Returns 0 both when no row matches and when the stored order was NULL, so callers
            ' cannot tell those cases apart.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And p.Column_Name = Column_Name)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                i_Fields_Order = obj_Resultado.Fields_Order
            Next
        End If

        Return i_Fields_Order

    End Function

    Public Function Get_Visible_Grid(ByVal Table_Name As String, ByVal Column_Name As String,
                                     Optional ByVal Schema_Name As String = "") As Boolean

        Dim bo_Fields_Visible_Grid As Boolean = False

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' False both when no row exists and when its visible_grid flag is False or was NULL.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And p.Column_Name = Column_Name)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                bo_Fields_Visible_Grid = obj_Resultado.Fields_Visible_Grid
            Next
        End If

        Return bo_Fields_Visible_Grid

    End Function

    Public Function Valid_Column_Filter(ByVal Table_Name As String, ByVal Column_Name As String,
                                        Optional ByVal Schema_Name As String = "") As Boolean

        Dim bo_Valid As Boolean = False

        ' Each Valid_ function first collapses any schema containing Tables_Prefix to the bare
        ' prefix, and only then defaults a blank schema as the getters do, so a prefixed schema
        ' name is looked up under the prefix alone.
        Schema_Name = IIf(Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Schema_Name)

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Besides schema, table and exact column name, the row's Fields_Filter must be True.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And
                                                                        p.Column_Name = Column_Name And p.Fields_Filter)

            ' Sets True on any match and never resets it, so the result is True exactly when
            ' FindAll found at least one row.
            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                bo_Valid = True
            Next
        End If

        Return bo_Valid

    End Function


    Public Function Valid_Column_Visible_Grid(ByVal Table_Name As String, ByVal Column_Name As String,
                                              Optional ByVal Schema_Name As String = "") As Boolean

        Dim bo_Valid As Boolean = False

        Schema_Name = IIf(Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Schema_Name)

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        ' Only this check also maps the BD_Almox schema, compared trimmed and case-insensitively,
        ' to the value Clas_Objetos.Get_Schema_Name_Prefix returns for it, after the collapse and
        ' default steps.
        If Schema_Name.Trim.ToLower = Clas_Main.Integracao.BD_Almox.ToLower Then
            Schema_Name = Clas_Objetos.Get_Schema_Name_Prefix(Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And
                                                                        p.Column_Name = Column_Name And p.Fields_Visible_Grid)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                bo_Valid = True
            Next
        End If

        Return bo_Valid

    End Function

    Public Function Valid_Column_Visible_Search(ByVal Table_Name As String, ByVal Column_Name As String,
                                                Optional ByVal Schema_Name As String = "") As Boolean

        Dim bo_Valid As Boolean = False

        Schema_Name = IIf(Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Schema_Name)

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Requires Fields_Visible_Search to be True on the exact-name match.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And
                                                                        p.Column_Name = Column_Name And p.Fields_Visible_Search)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                bo_Valid = True
            Next
        End If

        Return bo_Valid

    End Function

    Public Function Valid_Column_Control(ByVal Table_Name As String, ByVal Column_Name As String,
                                         Optional ByVal Schema_Name As String = "") As Boolean

        Dim bo_Valid As Boolean = False

        Schema_Name = IIf(Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Schema_Name)

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Requires Fields_Control to be True on the exact-name match.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And
                                                                        p.Column_Name = Column_Name And p.Fields_Control)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                bo_Valid = True
            Next
        End If

        Return bo_Valid

    End Function

    ''' <summary>
    ''' Obriga o Preenchimento da Coluna
    ''' </summary>
    Public Function Valid_Column_Required(ByVal Table_Name As String, ByVal Column_Name As String,
                                          Optional ByVal Schema_Name As String = "") As Boolean

        Dim bo_Valid As Boolean = False

        Schema_Name = IIf(Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Schema_Name)

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Only this check strips backticks from both sides of the schema, table and column
            ' comparisons, so `nome` and nome match here while the other Valid_ functions would
            ' treat them as different names.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                                            p.Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", "") And
                                                                                            p.Column_Name.Replace("`", "") = Column_Name.Replace("`", "") And p.Fields_Required)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                bo_Valid = True
            Next
        End If

        Return bo_Valid

    End Function

    Public Function Valid_Column_Dependency(ByVal Table_Name As String, ByVal Column_Name As String,
                                            Optional ByVal Schema_Name As String = "") As Boolean

        Dim bo_Valid As Boolean = False

        Schema_Name = IIf(Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Schema_Name)

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Requires Fields_Dependency to be True on the exact-name match.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And
                                                                        p.Column_Name = Column_Name And p.Fields_Dependency)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                bo_Valid = True
            Next
        End If

        Return bo_Valid

    End Function

    Public Function Valid_Column_Combo_Filter(ByVal Table_Name As String, ByVal Column_Name As String,
                                              Optional ByVal Schema_Name As String = "") As Boolean

        Dim bo_Valid As Boolean = False

        Schema_Name = IIf(Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Schema_Name)

        If Schema_Name.Trim.Length = 0 Then
            Schema_Name = IIf(Clas_MySQL.MySql_Schema_Name.Contains(Clas_Main.Tables_Prefix), Clas_Main.Tables_Prefix, Clas_MySQL.MySql_Schema_Name)
        End If

        If Table_Search_Setting IsNot Nothing Then

            ' Requires the row's Combo_Filter flag to be True on the exact-name match.
            Dim ls_Resultado As List(Of Clas_Search_Setting) = Table_Search_Setting.FindAll(Function(p) p.Schema_Name = Schema_Name And p.Table_Name = Table_Name.Replace("cep_", "") And
                                                                        p.Column_Name = Column_Name And p.Combo_Filter)

            For Each obj_Resultado As Clas_Search_Setting In ls_Resultado
                bo_Valid = True
            Next
        End If

        Return bo_Valid

    End Function

    ''' <summary>
    ''' Maps a MySQL data type name to a control name prefix: text and numeric types give txt_, bit
    ''' gives chk_, date and datetime give dtp_, blob gives pbx_ and longblob gives pcbx_. Any other
    ''' name, including one with a length such as varchar(50), matches no Case and returns an empty
    ''' string.
    ''' </summary>
    Function Get_TypeOf(ByVal Data_Type As String) As String

        Dim s_Retorno As String = ""

        Select Case Data_Type

            Case "varchar"
                s_Retorno = "txt_"
            Case "char"
                s_Retorno = "txt_"
            Case "longtext"
                s_Retorno = "txt_"
            Case "text"
                s_Retorno = "txt_"
            Case "bigint"
                s_Retorno = "txt_"
            Case "decimal"
                s_Retorno = "txt_"
            Case "double"
                s_Retorno = "txt_"
            Case "int"
                s_Retorno = "txt_"
            Case "tinyint"
                s_Retorno = "txt_"
            Case "smallint"
                s_Retorno = "txt_"

            Case "bit"
                s_Retorno = "chk_"

            Case "datetime"
                s_Retorno = "dtp_"
            Case "date"
                s_Retorno = "dtp_"

            Case "blob"
                s_Retorno = "pbx_"

            Case "longblob"
                s_Retorno = "pcbx_"

        End Select

        Return s_Retorno

    End Function

End Module
