Public Module Mod_DataGrid
    Private istr_Data_Base As String = ""
    Private istr_Nome_Tabela As String = ""
    Private Istr_Nome_Amigavel_Colunas(,) As String = Nothing
    Private istr_Nome_Colunas_Tabela() As String = Nothing
    Private istr_Nome_Colunas_Filtros() As String = Nothing
    Private istr_Criterio As String = ""
    Private Property Istr_Columns_Friend_Alignment As String(,) = Nothing
    Private Property Istr_Columns_Name As String() = Nothing
    Private Property Istr_Columns_Filter As String() = Nothing
    Private Property Itspb_ProgressBar As System.Windows.Forms.ToolStripProgressBar = Nothing
    Private Property Itssl_Percentage As System.Windows.Forms.ToolStripStatusLabel = Nothing
    Private Property Itssl_Information As System.Windows.Forms.ToolStripStatusLabel = Nothing
    Private Sub Initialize_ProgressBar_Owner(ByRef StatusStrip_Owner As System.Windows.Forms.StatusStrip)
        '*i Pega as barras de progresso para que possa ser visualizado o preenchimento do DataGrid
        '*o Pega as barras de progresso a serem usadas no preenchimento do DataGrid
        '*f System

        '*v Local
        Dim inti_Contador As Int32

        For inti_Contador = 0 To StatusStrip_Owner.Items.Count - 1

            If TypeOf StatusStrip_Owner.Items(inti_Contador) Is System.Windows.Forms.ToolStripProgressBar Then

                Itspb_ProgressBar = StatusStrip_Owner.Items(inti_Contador)

            ElseIf TypeOf StatusStrip_Owner.Items(inti_Contador) Is System.Windows.Forms.ToolStripStatusLabel Then

                If StatusStrip_Owner.Items(inti_Contador).Name.ToLower.Contains("tssl_percentual") Or _
                    StatusStrip_Owner.Items(inti_Contador).Name.ToLower.Contains("tssl_percentage") Then

                    Itssl_Percentage = StatusStrip_Owner.Items(inti_Contador)

                ElseIf StatusStrip_Owner.Items(inti_Contador).Name.ToLower.Contains("tssl_informacao") Or _
                    StatusStrip_Owner.Items(inti_Contador).Name.ToLower.Contains("tssl_information") Then

                    Itssl_Information = StatusStrip_Owner.Items(inti_Contador)

                End If

            End If

        Next

    End Sub
    Public Sub Load_Sub_Tables_DataGridView(ByRef Table_Name As String, ByRef DataGridView_Owner() As System.Windows.Forms.DataGridView, ByVal Criterion_Owner As String, ByVal Method_Owner As String _
                                            , ByVal View As Boolean, Optional ByVal StatusStrip_Owner As System.Windows.Forms.StatusStrip = Nothing, Optional ByVal Schema_Name As String = "" _
                                            , Optional ByVal Match As Boolean = False, Optional ByVal Type_Valid As Int32 = -1, Optional ByVal Criterio_Direct As Boolean = False)
        '*i Chama a função que irá preencher o datagrid e posteriormente aplicar os filtros
        '*o Nome do datagrid
        '*o Nome do método a ser chamado para totalização das quantidades dos ítens no datagrid, pois qualquer operação no componente é necessário que se faça na thread
        '   de onde o mesmo foi chamado, para não ocorrer conflito
        '*f System

        '*v Local
        Dim Columns_Friend_Alignment(,) As String = Nothing
        Dim Columns_Name() As String = Nothing
        Dim Columns_Filter() As String = Nothing
        Dim Index_DataGridView As Int32 = 0

        If Type_Valid < 0 Then

            Type_Valid = Mod_Search_Setting.SS_Visible_Grid

        End If

        '*p Monta as colunas de acordo com a search_setting da tabela
        If Clas_Pesquisa.Assemble_Columns_Search_Setting(CStr(IIf(View, "vw_" & Table_Name, Table_Name)), Columns_Friend_Alignment, Columns_Name, Columns_Filter, Schema_Name, Type_Valid, False, False, Nothing, False, View) Then

            '*p Localiza o datagrid referente à tabela
            For Index_Loop = DataGridView_Owner.GetLowerBound(0) To DataGridView_Owner.GetUpperBound(0)

                If DataGridView_Owner(Index_Loop).Name.ToLower.Replace("dwg_", "") = Table_Name.ToLower.Replace("`", "") Then

                    Index_DataGridView = Index_Loop

                    Exit For

                End If

            Next

            Call Mod_DataGrid.Load_Tables_DataGridView(DataGridView_Owner(Index_DataGridView), Table_Name, Criterion_Owner, Columns_Friend_Alignment, Columns_Name, Columns_Filter, View, StatusStrip_Owner, Schema_Name, Match, Criterio_Direct)

            With DataGridView_Owner(Index_DataGridView)
                '*p Ao final seleciona AllCells para que as colunas fiquem com a largura do conteúdo
                .AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
                .ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
                .RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.EnableResizing
            End With

            '*p É necessário chamar essa função durante o preenchimento do datagrid atráves do botão, pois o mesmo não coincide com a thread aonde o mesmo esta.
            '   por isso o método deve ser passado por parâmetro
            If Not Method_Owner Is Nothing Then

                If Method_Owner.Trim.Length > 0 Then

                    Call CallByName(DataGridView_Owner(Index_DataGridView).FindForm, Method_Owner, CallType.Method, DataGridView_Owner(Index_DataGridView))

                End If

            End If

        End If

    End Sub
    Public Sub Load_Tables_DataGridView(ByRef DataGridView_Owner As System.Windows.Forms.DataGridView, ByVal Table_Name As String, ByVal Criterion_Owner As String, ByVal Columns_Friend_Alignment(,) As String, ByVal Columns_Name() As String, ByVal Columns_Filter() As String, ByVal View As Boolean, Optional ByRef StatusStrip_Owner As System.Windows.Forms.StatusStrip = Nothing, Optional ByVal Schema_Name As String = "", Optional ByVal Match As Boolean = False, Optional ByVal Criterio_Direct As Boolean = False)
        '*i Preenchimento do DataGrid de acordo com os parâmetros que lhe forem passados
        '*o Schema_Name é o nome do schema no qual as tabelas estão
        '*r Nome da tabela >> fixo >> Tabela a ser preenchido >> String
        '*r Nome das colunas >> fixo >> Estrutura das colunas >> String
        '*r Nome dos filtros >> fixo >> Lista de colunas que irão passar por filtragem >> String

        Schema_Name = CStr(IIf(Schema_Name.Trim.Length = 0, Falcon_Sup.Clas_MySQL.MySql_Schema_Name, Schema_Name))

        Istr_Columns_Friend_Alignment = Columns_Friend_Alignment
        Istr_Columns_Name = Columns_Name
        Istr_Columns_Filter = Columns_Filter

        If Not StatusStrip_Owner Is Nothing Then

            Call Initialize_ProgressBar_Owner(StatusStrip_Owner)

        Else

            Itspb_ProgressBar = Nothing
            Itssl_Percentage = Nothing
            Itssl_Information = Nothing

        End If

        '*p Chama a função passando o nome do datagrid, o nome da tabela a ser preenchido, do filtro e do schema
        Call Initialize_DataGridView(DataGridView_Owner, CStr(IIf(View, "vw_" & Table_Name, Table_Name)), Criterion_Owner, Schema_Name, Match, Criterio_Direct)

    End Sub
    Private Sub Initialize_DataGridView(ByRef DataGridView_Owner As System.Windows.Forms.DataGridView, ByVal Table_Name As String, ByVal Criterion_Owner As String, ByVal Schema_Name As String, ByVal Match As Boolean, Optional ByVal Criterio_Direct As Boolean = False)
        '*i DataGrid Preenchimento
        '*o Schema_Name é o nome do schema no qual as tabelas estão
        '*r Nome do DataGrid >> fixo >> DataGrid a ser preenchido >> DataGrid
        '*r Nome da Tabela >> fixo >> Tabela a ser preenchido >> String
        '*r Critério >> fixo >> Comparador SQL da consulta a ser executado para preencher o DataGrid >> String

        Dim Istr_Query As String = ""
        Dim Istr_Data_Type As String = ""
        Dim Istr_Query_Filters() As String
        Dim Istr_Campo As String = ""
        Dim dst_Dados As New System.Data.DataSet
        Dim idt_Dados As New System.Data.DataTable
        Dim rowArquivo As System.Data.DataRow = Nothing
        Dim Istr_Query_Select As String = ""
        Dim Ors_Rst As New ADODB.Recordset

        With DataGridView_Owner
            '*p Antes de iniciar o preenchimento do datagrid é necessário que carregue com nenhuma linha e coluna, assim não havendo conflito com a carga anterior
            .DataSource = Nothing
            .Columns.Clear()
            .Rows.Clear()
            .Refresh()
            .SuspendLayout()
        End With

        With dst_Dados
            '*p Instancia o dataset da coleção virtual de tabelas, aonde será adicionada uma delas com a estrutura do datagrid
            .Tables.Clear()
            .Tables.Add(idt_Dados)

            With .Tables(0)
                '*p Carga da estrutura do datagrid
                If .Columns.Count > 0 Then

                    .Columns.Clear()

                End If

                With .Columns
                    For Each Istr_Column_Name In Istr_Columns_Name
                        '*p Monta a estrutura do datagrid a ser preenchido
                        Istr_Campo = Istr_Column_Name.Replace("`", "").Trim

                        '*p Monta uma string com as colunas a serem trazidas, ao invés de simplesmente utilizar o coringa
                        Istr_Query = Istr_Query & CStr(IIf(Istr_Query.Trim.Length > 0, ",", "")) & "`" & Istr_Campo & "`"

                        Istr_Data_Type = Mod_Structure_Table.Get_Data_Type(Table_Name, Istr_Campo, Schema_Name)

                        '*p Colocar os tipos corretos de acordo com o datatype pegado da schema
                        Select Case Istr_Data_Type.ToString.ToLower

                            Case "varchar", "char", "longtext", "text", "enum", "mediumtext", "set", "varbinary"

                                .Add(Istr_Campo, GetType(System.String))

                            Case "bigint", "decimal", "double"

                                .Add(Istr_Campo, GetType(System.Double))

                            Case "int", "tinyint", "smallint", "year"

                                .Add(Istr_Campo, GetType(System.Int32))

                            Case "bit"

                                .Add(Istr_Campo, GetType(System.Boolean))

                            Case "date", "datetime", "time", "timestamp"

                                .Add(Istr_Campo, GetType(System.DateTime))

                            Case Else
                                .Add(Istr_Campo, GetType(System.String))

                        End Select

                    Next

                End With

            End With

        End With

        With DataGridView_Owner
            '*p Carga do datagrid
            .DataSource = dst_Dados.Tables(0)

            '*p Ajuste do datagrid deve ser feito depois de ter sido preenchido, podendo assim ser feito para apontar diretamente para a coluna
            For Index_Coluna = Istr_Columns_Name.GetLowerBound(0) To Istr_Columns_Name.GetUpperBound(0)

                Istr_Campo = Istr_Columns_Name(Index_Coluna).Replace("`", "").Trim

                With .Columns(Istr_Campo)

                    '*p Deixa os campos não editáveis pelo datagrid
                    .ReadOnly = True

                    '*p Insere os nomes mais amigáveis no cabeçalho em vez dos nomes de colunas provindos tabela
                    .HeaderText = Istr_Columns_Friend_Alignment(Index_Coluna, 0)

                    Select Case Istr_Columns_Friend_Alignment(Index_Coluna, 1)

                        Case "E"

                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                        Case "C"

                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                        Case "D"

                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                        Case Else

                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    End Select

                    '*p Define os campos exibidos
                    .Visible = Mod_Search_Setting.Valid_Column_Visible_Grid(Table_Name.Replace("`", ""), Istr_Campo.Replace("`", ""), Schema_Name)

                End With

            Next

        End With

        If Not Criterio_Direct Then
            '*p Criterio de pesquisa
            If Not IsOperator(Criterion_Owner.ToString) Then

                If Not Match Then

                    Istr_Query_Filters = Split(Criterion_Owner, " ")

                Else

                    Istr_Query_Filters = Split(Criterion_Owner, "^")

                End If

                '*p À priori limpo o parâmetro para que eu possa montar conforme o padrão que eu quero
                Criterion_Owner = String.Empty

                For Each Istr_Search In Istr_Query_Filters

                    If Istr_Search.Trim.Length > 0 Then

                        Dim Criterion_Word As String = String.Empty

                        '*p Para filtrar, as colunas devem estar na schema como filtro
                        For Each Istr_Column_Filter In Istr_Columns_Filter

                            Criterion_Word = Criterion_Word & CStr(IIf(Criterion_Word.Trim.Length > 0, " OR ", "")) & _
                                "`" & Istr_Column_Filter.Replace("`", "") & "` LIKE('%" & _
                                Falcon_Sup.Clas_Main.Set_String_MySql(Istr_Search, True) & "%') "

                        Next

                        Criterion_Owner = Criterion_Owner & CStr(IIf(Criterion_Owner.Length > 0, " AND ", "")) & "(" & Criterion_Word & ")"

                    End If

                Next

            End If

        End If

        '*p Query de extração do conteúdo do datagrid
        Istr_Query_Select = "SELECT " & Istr_Query & " FROM " & CStr(IIf(Schema_Name.Trim.Length > 0, "`" & Schema_Name & "`.", "")) & "`" & Table_Name.Replace("`", "") & _
            "` `pri` " & CStr(IIf(Criterion_Owner.Trim.Length > 0, _
                                 " WHERE " & CStr(IIf(Left(Criterion_Owner.Trim, 3) = "AND", Mid(Criterion_Owner.Trim, 4).Trim, Criterion_Owner.Trim)), _
                                 ""))

        If Falcon_Sup.Clas_MySQL.Query_Consult(Istr_Query_Select, Ors_Rst, True, True) Then

            If Ors_Rst.State = ADODB.ObjectStateEnum.adStateOpen Then

                If Ors_Rst.RecordCount > 0 Then

                    If Not Itspb_ProgressBar Is Nothing Then

                        If Not Itspb_ProgressBar.Owner Is Nothing Then

                            '*p Inicia a ProgressBar
                            Call Falcon_Sup.Mod_Head.Progress_Bars(Itspb_ProgressBar, Itssl_Percentage, Itssl_Information, 0, Ors_Rst.RecordCount)

                        End If

                    End If

                    '*p Inicia um loop para carregar os dados

                    With dst_Dados.Tables(0)

                        .BeginLoadData()

                        rowArquivo = dst_Dados.Tables(0).NewRow

                        rowArquivo.Table.Rows.Clear()

                        While Not Ors_Rst.EOF

                            rowArquivo = dst_Dados.Tables(0).NewRow

                            For Index_Coluna = 0 To Ors_Rst.Fields.Count - 1

                                Select Case dst_Dados.Tables(0).Columns(Ors_Rst.Fields(Index_Coluna).Name).DataType

                                    Case GetType(System.Double)

                                        rowArquivo(Ors_Rst.Fields(Index_Coluna).Name) = IIf(IsDBNull(Ors_Rst.Fields(Index_Coluna).Value), 0, Ors_Rst.Fields(Index_Coluna).Value)

                                    Case GetType(System.Int32)

                                        rowArquivo(Ors_Rst.Fields(Index_Coluna).Name) = IIf(IsDBNull(Ors_Rst.Fields(Index_Coluna).Value), 0, Ors_Rst.Fields(Index_Coluna).Value)

                                    Case GetType(System.Boolean)

                                        rowArquivo(Ors_Rst.Fields(Index_Coluna).Name) = IIf(IIf(IsDBNull(Ors_Rst.Fields(Index_Coluna).Value), 0, Ors_Rst.Fields(Index_Coluna).Value) = 1, True, False)

                                    Case GetType(System.DateTime)

                                        rowArquivo(Ors_Rst.Fields(Index_Coluna).Name) = IIf(IsDBNull(Ors_Rst.Fields(Index_Coluna).Value), New Date(1900, 1, 1), Ors_Rst.Fields(Index_Coluna).Value)

                                    Case Else

                                        rowArquivo(Ors_Rst.Fields(Index_Coluna).Name) = IIf(IsDBNull(Ors_Rst.Fields(Index_Coluna).Value), "", Ors_Rst.Fields(Index_Coluna).Value)

                                End Select

                            Next

                            rowArquivo.Table.AcceptChanges()

                            dst_Dados.Tables(0).Rows.Add(rowArquivo)

                            Ors_Rst.MoveNext()

                            If Not Itspb_ProgressBar Is Nothing Then

                                '*p Efetua a atualização da barra de progresso
                                Call Falcon_Sup.Mod_Head.Progress_Bars(Itspb_ProgressBar, Itssl_Percentage, Itssl_Information, 1, 0)

                            End If

                        End While

                        dst_Dados.AcceptChanges()

                        .EndLoadData()
                        rowArquivo.Table.Dispose()
                        dst_Dados.Dispose()
                        idt_Dados.Dispose()

                    End With

                End If

                Ors_Rst.Close()

            End If

        End If

        DataGridView_Owner.ResumeLayout()

        Ors_Rst = Nothing

    End Sub
    Private Function IsOperator(ByVal Value As String) As Boolean
        '*i Verifica se a string contem algum dos operadores abaixo
        '*o Operador
        '*f System

        If Value.Contains("=") Or Value.Contains(">") Or Value.Contains("<") Or Value.Contains(">=") Or Value.Contains("<=") Or Value.Contains("<>") Or Value.Contains("LIKE") Or Value.Contains("BETWEEN") Then

            Return True

        Else

            Return False

        End If

    End Function
    Public Sub Tsp_Sub_Tables_Filter_Tsb_Filter_Click(ByRef sender As Object, ByRef DataGridView_Owner() As System.Windows.Forms.DataGridView, ByRef ToolStrip_Filters_Owner() As System.Windows.Forms.ToolStrip)
        '*i O filtro tem por função marcar um botão para que as subtabelas possam exibir apenas um determinado tipo de informação
        '*r String >> botões >> Botão que detem o filtro >> Button
        '*o Em que este subprocedimento poderá receber qualquer quantidade de botões que tenha sido cadastrada
        '*f system

        '*v Local
        Dim Index_Subtables_Filter As Int32 = 0
        Dim Istr_Criterio_Regiao As String = String.Empty
        Dim Istr_Criterio_Proprietario As String = String.Empty
        Dim Istr_Criterio_Tensao As String = String.Empty
        Dim Istr_Schema_Name As String = String.Empty
        Dim bdg_DataBinding As New System.Windows.Forms.BindingSource
        Dim lng_Loop_Count_Schema_Name_Error As Int32 = 0
        Dim Item_Owner As Object

        '*p Pega o Schema_Name referente ao nome da tabela que deve ter seus filtros alterados
        Istr_Schema_Name = Left(sender.Name, InStr(sender.Name.ToString.ToLower, "_tsb", CompareMethod.Text) - 1).ToLower.Replace("tsp_", "")

        '*p Localiza o datagrid referente à tabela
        For lng_Loop_Count_Schema_Name_Error = DataGridView_Owner.GetLowerBound(0) To DataGridView_Owner.GetUpperBound(0)

            If DataGridView_Owner(lng_Loop_Count_Schema_Name_Error).Name.ToLower.Replace("dwg_", "") = Istr_Schema_Name.ToLower.Replace("`", "") Then

                Index_Subtables_Filter = lng_Loop_Count_Schema_Name_Error

                Exit For

            End If

        Next

        For Each Item_Owner In ToolStrip_Filters_Owner(Index_Subtables_Filter).Items

            If TypeOf Item_Owner Is System.Windows.Forms.ToolStripButton Then

                If DirectCast(Item_Owner, System.Windows.Forms.ToolStripButton).Checked Then

                    If DirectCast(Item_Owner, System.Windows.Forms.ToolStripButton).Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Region_Urban) Then

                        Istr_Criterio_Regiao = Istr_Criterio_Regiao & _
                            CStr(IIf(Istr_Criterio_Regiao.Trim.Length > 0, " or ", "")) & Clas_Objetos.CO_Filter_Value_Region_Urban

                    ElseIf DirectCast(Item_Owner, System.Windows.Forms.ToolStripButton).Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Region_Rural) Then

                        Istr_Criterio_Regiao = Istr_Criterio_Regiao & _
                            CStr(IIf(Istr_Criterio_Regiao.Trim.Length > 0, " or ", "")) & Clas_Objetos.CO_Filter_Value_Region_Rural

                    ElseIf DirectCast(Item_Owner, System.Windows.Forms.ToolStripButton).Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Proprietary_Distributor) Then

                        Istr_Criterio_Proprietario = Istr_Criterio_Proprietario & _
                            CStr(IIf(Istr_Criterio_Proprietario.Trim.Length > 0, " or ", "")) & Clas_Objetos.CO_Filter_Value_Proprietary_Distributor

                    ElseIf DirectCast(Item_Owner, System.Windows.Forms.ToolStripButton).Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Proprietary_Others) Then

                        Istr_Criterio_Proprietario = Istr_Criterio_Proprietario & _
                            CStr(IIf(Istr_Criterio_Proprietario.Trim.Length > 0, " or ", "")) & Clas_Objetos.CO_Filter_Value_Proprietary_Others

                    ElseIf DirectCast(Item_Owner, System.Windows.Forms.ToolStripButton).Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Medium_Tensao_Group) Then

                        Istr_Criterio_Tensao = Istr_Criterio_Tensao & _
                            CStr(IIf(Istr_Criterio_Tensao.Trim.Length > 0, " or ", "")) & Clas_Objetos.CO_Filter_Value_Medium_Tensao_Group

                    ElseIf DirectCast(Item_Owner, System.Windows.Forms.ToolStripButton).Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Lower_Tensao_Group) Then

                        Istr_Criterio_Tensao = Istr_Criterio_Tensao & _
                            CStr(IIf(Istr_Criterio_Tensao.Trim.Length > 0, " or ", "")) & Clas_Objetos.CO_Filter_Value_Lower_Tensao_Group

                    End If

                End If

            End If

        Next

        With bdg_DataBinding
            .DataSource = DataGridView_Owner(Index_Subtables_Filter).DataSource
            .Filter = String.Join(" and ", New String() {Istr_Criterio_Regiao, Istr_Criterio_Proprietario, Istr_Criterio_Tensao}.Where(Function(Criterio) Criterio.Trim.Length > 0).Select(Function(Criterio) "(" & Criterio & ")"))

        End With

    End Sub
    Public Sub Totalize_Sub_Tables_DataGridView_Toolstrip(ByRef DataGridView_Owner As System.Windows.Forms.DataGridView, ByRef ToolStrip_Filters() As System.Windows.Forms.ToolStrip)
        '*i Calcula as quantidades e km de acordo com os filtros, conforme as colunas existentes no datagrid
        '*o Evento
        '*f System

        '*v Fixo
        Dim Istr_Array_Cells_Names() As String = Split(Get_Cells_Name_DataGridView(DataGridView_Owner), ",")

        '*v Local
        Dim Istr_Table_Name As String = Falcon_Sup.Mod_Head.Normalize_Table_Name(DataGridView_Owner.Name)
        Dim Int_Index_ToolStrip_Filters As Int32 = 0
        Dim Int_Index_ToolStripTextBox_Total As Int32 = -1
        Dim Int_Index_ToolStripTextBox_Region_Urban As Int32 = -1
        Dim Int_Index_ToolStripTextBox_Region_Rural As Int32 = -1
        Dim Int_Index_ToolStripTextBox_Proprietary_Distributor As Int32 = -1
        Dim Int_Index_ToolStripTextBox_Proprietary_Others As Int32 = -1
        Dim Int_Index_ToolStripTextBox_Medium_Tensao_Group As Int32 = -1
        Dim Int_Index_ToolStripTextBox_Lower_Tensao_Group As Int32 = -1
        Dim Ilng_Km_Total As Double = 0
        Dim Ilng_Km_Total_Urban As Double = 0
        Dim Ilng_Km_Total_Rural As Double = 0
        Dim Ilng_Km_Total_Proprietary_Distributer As Double = 0
        Dim Ilng_Km_Total_Proprietary_Others As Double = 0
        Dim Ilng_Km_Total_Medium_Tensao_Group As Double = 0
        Dim Ilng_Km_Total_Lower_Tensao_Group As Double = 0
        Dim Value_Km As Double = 0
        Dim Istr_Type_Classe As String = "#0"
        Dim Int_Factor_Divide As Int32 = 1

        '*p Primeiro detecta os nomes dos toolstriptextbox
        For Index_ToolStrip_Filters = ToolStrip_Filters.GetLowerBound(0) To ToolStrip_Filters.GetUpperBound(0)

            If ToolStrip_Filters(Index_ToolStrip_Filters).Name.ToLower.Contains(Istr_Table_Name.ToLower.Replace("`", "")) Then

                Int_Index_ToolStrip_Filters = Index_ToolStrip_Filters

                Exit For

            End If

        Next

        For Each Item_Owner As System.Windows.Forms.ToolStripItem In ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items

            If TypeOf Item_Owner Is System.Windows.Forms.ToolStripTextBox Then

                If Item_Owner.Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Total) Then

                    Int_Index_ToolStripTextBox_Total = Item_Owner.Owner.Items.IndexOf(Item_Owner)

                ElseIf Item_Owner.Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Region_Urban) Then

                    Int_Index_ToolStripTextBox_Region_Urban = Item_Owner.Owner.Items.IndexOf(Item_Owner)

                ElseIf Item_Owner.Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Region_Rural) Then

                    Int_Index_ToolStripTextBox_Region_Rural = Item_Owner.Owner.Items.IndexOf(Item_Owner)

                ElseIf Item_Owner.Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Proprietary_Distributor) Then

                    Int_Index_ToolStripTextBox_Proprietary_Distributor = Item_Owner.Owner.Items.IndexOf(Item_Owner)

                ElseIf Item_Owner.Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Proprietary_Others) Then

                    Int_Index_ToolStripTextBox_Proprietary_Others = Item_Owner.Owner.Items.IndexOf(Item_Owner)

                ElseIf Item_Owner.Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Medium_Tensao_Group) Then

                    Int_Index_ToolStripTextBox_Medium_Tensao_Group = Item_Owner.Owner.Items.IndexOf(Item_Owner)

                ElseIf Item_Owner.Name.ToLower.Contains(Clas_Objetos.CO_Filter_ToolStripButton_Lower_Tensao_Group) Then

                    Int_Index_ToolStripTextBox_Lower_Tensao_Group = Item_Owner.Owner.Items.IndexOf(Item_Owner)

                End If

            End If

        Next

        If Int_Index_ToolStripTextBox_Total >= 0 AndAlso DirectCast(ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items.Item(Int_Index_ToolStripTextBox_Total), System.Windows.Forms.ToolStripTextBox).Name.Contains("_Tst_Qtd_") Then

            Value_Km = 1
            Istr_Type_Classe = "#0"
            Int_Factor_Divide = 1

        ElseIf Int_Index_ToolStripTextBox_Total >= 0 AndAlso DirectCast(ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items.Item(Int_Index_ToolStripTextBox_Total), System.Windows.Forms.ToolStripTextBox).Name.Contains("_Tst_Km_") Then

            Value_Km = 0
            Istr_Type_Classe = "#,#####0.00000"
            Int_Factor_Divide = 1000

        End If

        '*p Coleta todos os dados
        With DataGridView_Owner

            If .Rows.Count > 0 Then

                For Index_Row = 0 To .Rows.Count - 1

                    '*p Pega o comprimento, esta medida sai em metro
                    If Int_Factor_Divide = 1000 AndAlso Array.IndexOf(Istr_Array_Cells_Names, Clas_Objetos.CO_Field_Value_Wire_Length, 0) >= 0 Then

                        Value_Km = CDbl(IIf(IsNumeric(.Rows(Index_Row).Cells(Clas_Objetos.CO_Field_Value_Wire_Length).Value), .Rows(Index_Row).Cells(Clas_Objetos.CO_Field_Value_Wire_Length).Value, 0))

                    End If

                    Ilng_Km_Total = Ilng_Km_Total + Value_Km

                    If Array.IndexOf(Istr_Array_Cells_Names, Clas_Objetos.CO_Field_Filter_Initials_Region, 0) >= 0 Then

                        If .Rows(Index_Row).Cells(Clas_Objetos.CO_Field_Filter_Initials_Region).Value.ToString.ToUpper = "UB" Then

                            If Int_Index_ToolStripTextBox_Region_Urban >= 0 Then

                                Ilng_Km_Total_Urban = Ilng_Km_Total_Urban + Value_Km

                            End If

                        ElseIf .Rows(Index_Row).Cells(Clas_Objetos.CO_Field_Filter_Initials_Region).Value.ToString.ToUpper = "RU" Then

                            If Int_Index_ToolStripTextBox_Region_Rural >= 0 Then

                                Ilng_Km_Total_Rural = Ilng_Km_Total_Rural + Value_Km

                            End If

                        End If

                    End If

                    If Array.IndexOf(Istr_Array_Cells_Names, Clas_Objetos.CO_Field_Filter_Initials_Proprietary, 0) >= 0 Then

                        If .Rows(Index_Row).Cells(Clas_Objetos.CO_Field_Filter_Initials_Proprietary).Value.ToString.ToUpper = Clas_Objetos.CO_Filter_Value_Acronym_Property.Trim.ToUpper Then

                            If Int_Index_ToolStripTextBox_Proprietary_Distributor >= 0 Then

                                Ilng_Km_Total_Proprietary_Distributer = Ilng_Km_Total_Proprietary_Distributer + Value_Km

                            End If

                        ElseIf .Rows(Index_Row).Cells(Clas_Objetos.CO_Field_Filter_Initials_Proprietary).Value.ToString.ToUpper <> Clas_Objetos.CO_Filter_Value_Acronym_Property.Trim.ToUpper Then

                            If Int_Index_ToolStripTextBox_Proprietary_Others >= 0 Then

                                Ilng_Km_Total_Proprietary_Others = Ilng_Km_Total_Proprietary_Others + Value_Km

                            End If

                        End If

                    End If

                    If Array.IndexOf(Istr_Array_Cells_Names, Clas_Objetos.CO_Field_Filter_Initials_Type_Tensao_Group, 0) >= 0 Then

                        If .Rows(Index_Row).Cells(Clas_Objetos.CO_Field_Filter_Initials_Type_Tensao_Group).Value.ToString.ToUpper = "MT" Then

                            If Int_Index_ToolStripTextBox_Medium_Tensao_Group >= 0 Then

                                Ilng_Km_Total_Medium_Tensao_Group = Ilng_Km_Total_Medium_Tensao_Group + Value_Km

                            End If

                        ElseIf .Rows(Index_Row).Cells(Clas_Objetos.CO_Field_Filter_Initials_Type_Tensao_Group).Value.ToString.ToUpper = "BT" Then

                            If Int_Index_ToolStripTextBox_Lower_Tensao_Group >= 0 Then

                                Ilng_Km_Total_Lower_Tensao_Group = Ilng_Km_Total_Lower_Tensao_Group + Value_Km

                            End If

                        End If

                    End If

                Next

            End If

        End With

        If Int_Index_ToolStripTextBox_Total >= 0 Then

            DirectCast(ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items(Int_Index_ToolStripTextBox_Total), System.Windows.Forms.ToolStripTextBox).Text = Format$(Ilng_Km_Total / Int_Factor_Divide, Istr_Type_Classe)

        End If

        If Int_Index_ToolStripTextBox_Region_Urban >= 0 Then

            DirectCast(ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items(Int_Index_ToolStripTextBox_Region_Urban), System.Windows.Forms.ToolStripTextBox).Text = Format$(Ilng_Km_Total_Urban / Int_Factor_Divide, Istr_Type_Classe)

        End If

        If Int_Index_ToolStripTextBox_Region_Rural >= 0 Then

            DirectCast(ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items(Int_Index_ToolStripTextBox_Region_Rural), System.Windows.Forms.ToolStripTextBox).Text = Format$(Ilng_Km_Total_Rural / Int_Factor_Divide, Istr_Type_Classe)

        End If

        If Int_Index_ToolStripTextBox_Proprietary_Distributor >= 0 Then

            DirectCast(ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items.Item(Int_Index_ToolStripTextBox_Proprietary_Distributor), System.Windows.Forms.ToolStripTextBox).Text = Format$(Ilng_Km_Total_Proprietary_Distributer / Int_Factor_Divide, Istr_Type_Classe)

        End If

        If Int_Index_ToolStripTextBox_Proprietary_Others >= 0 Then

            DirectCast(ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items(Int_Index_ToolStripTextBox_Proprietary_Others), System.Windows.Forms.ToolStripTextBox).Text = Format$(Ilng_Km_Total_Proprietary_Others / Int_Factor_Divide, Istr_Type_Classe)

        End If

        If Int_Index_ToolStripTextBox_Medium_Tensao_Group >= 0 Then

            DirectCast(ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items(Int_Index_ToolStripTextBox_Medium_Tensao_Group), System.Windows.Forms.ToolStripTextBox).Text = Format$(Ilng_Km_Total_Medium_Tensao_Group / Int_Factor_Divide, Istr_Type_Classe)

        End If

        If Int_Index_ToolStripTextBox_Lower_Tensao_Group >= 0 Then

            DirectCast(ToolStrip_Filters(Int_Index_ToolStrip_Filters).Items(Int_Index_ToolStripTextBox_Lower_Tensao_Group), System.Windows.Forms.ToolStripTextBox).Text = Format$(Ilng_Km_Total_Lower_Tensao_Group / Int_Factor_Divide, Istr_Type_Classe)

        End If

    End Sub
    Private Function Get_Cells_Name_DataGridView(ByRef DataGridView_Owner As System.Windows.Forms.DataGridView) As String
        '*i Pega o nome das colunas do DataGridView
        '*o cabeçalho
        '*o String com o nome de todas as colunas
        '*f System

        '*v Local
        Dim Istr_Return As String = ""
        Dim lng_Index_Colunas_DGV As Int32
        Dim DGV_Colunas As System.Windows.Forms.DataGridView = DataGridView_Owner

        For lng_Index_Colunas_DGV = 0 To DGV_Colunas.ColumnCount - 1

            Istr_Return = Istr_Return & CStr(IIf(Istr_Return.Trim.Length > 0, ",", "")) & _
                DGV_Colunas.Columns(lng_Index_Colunas_DGV).Name

        Next

        DGV_Colunas = Nothing

        Get_Cells_Name_DataGridView = Istr_Return

    End Function
    Private Function Get_Names_ToolStripTextBox(ByRef ToolStrip_Filters As System.Windows.Forms.ToolStrip)
        '*i Pega os nomes das caixas de texto que estão contidas no toolstrip
        '*o Retorna o nome das caixas de texto
        '*f System

        '*v Local
        Dim Istr_Return As String = ""
        Dim Index_toolStrip_Item As Int32 = 0

        With ToolStrip_Filters

            For Index_toolStrip_Item = 0 To .Items.Count - 1

                If TypeOf .Items.Item(Index_toolStrip_Item) Is System.Windows.Forms.ToolStripTextBox Then

                    Istr_Return = _
                        Istr_Return & CStr(IIf(Istr_Return.Trim.Length > 0, ",", "")) & _
                        .Items.Item(Index_toolStrip_Item).Name

                End If

            Next

        End With

        Return Istr_Return

    End Function
    Public Sub Export_DataGridView(ByRef DataGridView_Owner() As System.Windows.Forms.DataGridView)
        '*i Chama a função que irá exportar os dados do DataGrid para uma planilha Excel
        '*o Janela de diálogo de salvar arquivo
        '*f Excel | BD

        '*v Local
        Dim Istr_DataGridView_Name As String = String.Empty
        Dim GXS As New GemBox.Spreadsheet.ExcelFile
        Dim Sfd_Save As New System.Windows.Forms.SaveFileDialog

        With GXS

            .DefaultFontName = "Calibri"
            .DefaultFontSize = 11 * 20

        End With

        With Sfd_Save

            '*p Definindo alguns parâmetros
            .Filter = "XLS (*.xls)|*.xls|XLSX (*.xlsx)|*.xlsx|ODS (*.ods)|*.ods|CSV (*.csv)|*.csv"
            .FilterIndex = 2

        End With

        If Sfd_Save.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            '*p inicia o processamento de saida dos arquivos.
            With GXS

                For Index_DataGridView = DataGridView_Owner.GetLowerBound(0) To DataGridView_Owner.GetUpperBound(0)

                    Istr_DataGridView_Name = Falcon_Sup.Mod_Head.Normalize_Table_Name(DataGridView_Owner(Index_DataGridView).Name)

                    .Worksheets.Add(Istr_DataGridView_Name)

                Next

                For Index_DataGridView = DataGridView_Owner.GetLowerBound(0) To DataGridView_Owner.GetUpperBound(0)

                    Istr_DataGridView_Name = Falcon_Sup.Mod_Head.Normalize_Table_Name(DataGridView_Owner(Index_DataGridView).Name)

                    For Index_Column As Int32 = 0 To DataGridView_Owner(Index_DataGridView).ColumnCount - 1

                        With .Worksheets(Istr_DataGridView_Name).Cells

                            '*p Cabeçalho
                            .Item(0, Index_Column).Style.Font.Weight = 700
                            .Item(0, Index_Column).Value = DataGridView_Owner(Index_DataGridView).Columns(Index_Column).HeaderText

                        End With

                    Next

                    For Index_Column As Int32 = 0 To DataGridView_Owner(Index_DataGridView).ColumnCount - 1

                        For Index_Row As Int32 = 0 To DataGridView_Owner(Index_DataGridView).RowCount - 1

                            With .Worksheets(Istr_DataGridView_Name).Cells
                                .Item(Index_Row + 1, Index_Column).Value = DataGridView_Owner(Index_DataGridView).Rows(Index_Row).Cells(Index_Column).Value
                            End With

                        Next

                    Next

                Next

                If Sfd_Save.FilterIndex = 1 Or Sfd_Save.FilterIndex = 2 Then

                    For Each Worksheet_Owner As GemBox.Spreadsheet.ExcelWorksheet In .Worksheets : With Worksheet_Owner

                        For Index_Column As Int32 = 0 To .CalculateMaxUsedColumns - 1

                            .Columns(Index_Column).AutoFit()

                        Next

                    End With : Next

                End If

                '*p Grava o arquivo resultante no formato escolhido
                Try

                    Select Case Sfd_Save.FilterIndex

                        Case 1

                            '*p Formata o arquivo resultante para excel
                            GXS.SaveXls(Sfd_Save.FileName)

                        Case 2

                            '*p Formata o arquivo resultante para excel
                            GXS.SaveXlsx(Sfd_Save.FileName)

                        Case 3

                            '*p Formata o arquivo resultante para openoffice calc
                            GXS.SaveOds(Sfd_Save.FileName)

                        Case 4

                            Dim Csv_Separator As Char = Nothing
                            GXS.SaveCsv(Sfd_Save.FileName, CType(CInt(Csv_Separator = ";"), GemBox.Spreadsheet.CsvType))

                    End Select

                    System.Windows.Forms.MessageBox.Show("Expotação concluída!", Falcon_Sup.Clas_Main.Default_MessageBox_System, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                Catch ex As Exception

                    System.Windows.Forms.MessageBox.Show("Errp ao gravar o arquivo!" & vbNewLine & ex.Message, Falcon_Sup.Clas_Main.Default_MessageBox_System, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

                End Try

            End With

        End If

    End Sub
    Public Sub Export_DataGridView(ByRef DataGridView_Owner As System.Windows.Forms.DataGridView)
        '*i A partir do DataGrid, exporta os dados filtrados para uma planilha EXCEL
        '*f Excel

        '*v Local
        Dim Istr_DataGridView_Name As String = Falcon_Sup.Mod_Head.Normalize_Table_Name(DataGridView_Owner.Name)
        Dim GXS As New GemBox.Spreadsheet.ExcelFile
        Dim Sfd_Save As New System.Windows.Forms.SaveFileDialog

        With GXS

            .DefaultFontName = "Calibri"
            .DefaultFontSize = 11 * 20

        End With

        With Sfd_Save

            '*p Definindo alguns parâmetros
            .Filter = "XLS (*.xls)|*.xls|XLSX (*.xlsx)|*.xlsx|ODS (*.ods)|*.ods|CSV (*.csv)|*.csv"
            .FilterIndex = 2

        End With

        If Sfd_Save.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            '*p inicia o processamento de saida dos arquivos.
            With GXS

                .Worksheets.Add(Istr_DataGridView_Name)

                For Index_Column As Int32 = 0 To DataGridView_Owner.ColumnCount - 1

                    With .Worksheets(Istr_DataGridView_Name).Cells

                        '*p Cabeçalho
                        .Item(0, Index_Column).Style.Font.Weight = 700
                        .Item(0, Index_Column).Value = DataGridView_Owner.Columns(Index_Column).HeaderText

                    End With

                Next

                For Index_Column As Int32 = 0 To DataGridView_Owner.ColumnCount - 1

                    For Index_Row As Int32 = 0 To DataGridView_Owner.RowCount - 1

                        With .Worksheets(Istr_DataGridView_Name).Cells
                            .Item(Index_Row + 1, Index_Column).Value = DataGridView_Owner.Rows(Index_Row).Cells(Index_Column).Value
                        End With

                    Next

                Next

                If Sfd_Save.FilterIndex = 1 Or Sfd_Save.FilterIndex = 2 Then

                    With .Worksheets(Istr_DataGridView_Name)

                        For Index_Column As Int32 = 0 To .CalculateMaxUsedColumns - 1

                            .Columns(Index_Column).AutoFit()

                        Next

                    End With

                End If

                '*p Grava o arquivo resultante no formato escolhido
                Try

                    Select Case Sfd_Save.FilterIndex

                        Case 1

                            '*p Formata o arquivo resultante para excel
                            GXS.SaveXls(Sfd_Save.FileName)

                        Case 2

                            '*p Formata o arquivo resultante para excel
                            GXS.SaveXlsx(Sfd_Save.FileName)

                        Case 3

                            '*p Formata o arquivo resultante para openoffice calc
                            GXS.SaveOds(Sfd_Save.FileName)

                        Case 4

                            Dim Csv_Separator As Char = Nothing
                            GXS.SaveCsv(Sfd_Save.FileName, CType(CInt(Csv_Separator = ";"), GemBox.Spreadsheet.CsvType))

                    End Select

                    System.Windows.Forms.MessageBox.Show("Expotação concluída!", Falcon_Sup.Clas_Main.Default_MessageBox_System, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                Catch ex As Exception

                    System.Windows.Forms.MessageBox.Show("Errp ao gravar o arquivo!" & vbNewLine & ex.Message, Falcon_Sup.Clas_Main.Default_MessageBox_System, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

                End Try

            End With

        End If

    End Sub
    Public Sub Export_DataGridView_Managerial_Physical_Custom(ByRef DataGridView_Owner() As System.Windows.Forms.DataGridView, ByVal Columns_Merge(,) As Int32)
        '*i Exporta os DataGridView personalizando
        '*o Gera uma planilha com os dados DataGridView, agrupando as colunas informadas
        '*f Excel | String

        '*v Local
        Dim Istr_DataGridView_Name As String = String.Empty
        Dim Istr_Cell_Begin As String = String.Empty
        Dim Istr_Cell_End As String = String.Empty
        Dim Istr_Comparator As String = String.Empty
        Dim Ins_Count As Int32 = 1
        Dim Ins_Column As Int32 = 0
        Dim GXS As New GemBox.Spreadsheet.ExcelFile
        Dim GXW As GemBox.Spreadsheet.ExcelWorksheet = Nothing
        Dim GXR As GemBox.Spreadsheet.CellRange = Nothing
        Dim GXC As GemBox.Spreadsheet.CellRange = Nothing
        Dim Sfd_Save As New System.Windows.Forms.SaveFileDialog

        With GXS

            .DefaultFontName = "Calibri"
            .DefaultFontSize = 11 * 20

        End With

        With Sfd_Save

            '*p Definindo alguns parâmetros
            .Filter = "XLS (*.xls)|*.xls|XLSX (*.xlsx)|*.xlsx|ODS (*.ods)|*.ods|CSV (*.csv)|*.csv"
            .FilterIndex = 2

        End With

        If Sfd_Save.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            '*p inicia o processamento de saida dos arquivos.
            With GXS

                For Each DGV_Owner In DataGridView_Owner

                    Istr_DataGridView_Name = Falcon_Sup.Mod_Head.Normalize_Table_Name(DGV_Owner.Name)

                    .Worksheets.Add(Istr_DataGridView_Name)

                Next

                For Each DGV_Owner In DataGridView_Owner

                    Istr_DataGridView_Name = Falcon_Sup.Mod_Head.Normalize_Table_Name(DGV_Owner.Name)

                    For Each column As System.Windows.Forms.DataGridViewColumn In DGV_Owner.Columns

                        With .Worksheets(Istr_DataGridView_Name).Cells

                            '*p Cabeçalho
                            .Item(0, column.Index).Style.Font.Weight = 700

                            .Item(0, column.Index).Value() = column.HeaderText

                        End With

                    Next

                    For Each column As System.Windows.Forms.DataGridViewColumn In DGV_Owner.Columns

                        For Each row As System.Windows.Forms.DataGridViewRow In DGV_Owner.Rows

                            With .Worksheets(Istr_DataGridView_Name).Cells

                                '*p Verifica se é número antes de qualquer coisa
                                If IsNumeric(row.Cells(column.Index).Value) Then

                                    If row.Cells(column.Index).Value.ToString.Contains(",") Then

                                        .Item(row.Index + 1, column.Index).Value() = CType(row.Cells(column.Index).Value, Double)
                                        .Item(row.Index + 1, column.Index).Style.NumberFormat = "#.##0,00"

                                    Else

                                        .Item(row.Index + 1, column.Index).Value() = CType(row.Cells(column.Index).Value, Double)
                                        .Item(row.Index + 1, column.Index).Style.NumberFormat = "#"

                                    End If

                                Else

                                    .Item(row.Index + 1, column.Index).Value() = row.Cells(column.Index).Value

                                End If

                            End With

                        Next

                    Next

                Next

                '*p Determinadas colunas têm repetição de informação, por exemplo, um processo repetido em cada um dos segmentos que possui. Para evitar a repetição,
                '   as células repetidas em sequência nas colunas informadas são agrupadas (mescladas) em uma só.
                '   Para coletar essa informação é necessário passar uma array2d com o número inteiro da ordem de cada coluna a ser agrupada.

                If Sfd_Save.FilterIndex = 1 Or Sfd_Save.FilterIndex = 2 Then

                    For Each DGV_Owner In DataGridView_Owner

                        Istr_DataGridView_Name = Falcon_Sup.Mod_Head.Normalize_Table_Name(DGV_Owner.Name)

                        GXW = .Worksheets(Istr_DataGridView_Name)

                        With GXW

                            Ins_Column = .CalculateMaxUsedColumns

                            GXR = .GetUsedCellRange

                            '*p Ajusta as colunas para exibir o valor máximo de informações 
                            For Index_Column As Int32 = 0 To Ins_Column - 1

                                .Columns(Index_Column).AutoFit()

                            Next

                            '*p Processo de agrupar: identificar as colunas a serem agrupadas e seus respectivos índices
                            For Each Array_Column As Int32 In Columns_Merge

                                Istr_Comparator = CStr(.Rows(1).Cells(Array_Column).Value)

                                For Ins_Row As Int32 = CInt(Falcon_Sup.Mod_Head.Numeric_Only(GXR.StartPosition)) To CInt(Falcon_Sup.Mod_Head.Numeric_Only(GXR.EndPosition))

                                    If Istr_Comparator <> .Rows(Ins_Row).Cells(Array_Column).Value _
                                         OrElse Ins_Row = CInt(Falcon_Sup.Mod_Head.Numeric_Only(GXR.EndPosition)) Then

                                        With .Columns(Array_Column).Cells

                                            Istr_Cell_Begin = .StartPosition.Replace(CInt(Falcon_Sup.Mod_Head.Numeric_Only(.StartPosition)), "") & Ins_Count + 1
                                            Istr_Cell_End = .StartPosition.Replace(CInt(Falcon_Sup.Mod_Head.Numeric_Only(.StartPosition)), "") & Ins_Row

                                        End With

                                        '*p Só agrupa quando há mais de uma célula
                                        If Istr_Cell_Begin <> Istr_Cell_End Then

                                            GXC = .Cells.GetSubrange(Istr_Cell_Begin, Istr_Cell_End)

                                            '*p Faz nas células preenchidas o merge
                                            With GXC

                                                .Merged = True

                                                '*p Alinhando a célula com o conteúdo
                                                .Style.HorizontalAlignment = GemBox.Spreadsheet.HorizontalAlignmentStyle.Left
                                                .Style.VerticalAlignment = GemBox.Spreadsheet.VerticalAlignmentStyle.Center

                                            End With

                                        End If

                                        Ins_Count = Ins_Row
                                        Istr_Comparator = CStr(.Rows(Ins_Row).Cells(Array_Column).Value)

                                    End If

                                Next

                                Ins_Count = 1

                            Next

                        End With

                    Next

                End If

                '*p Grava o arquivo resultante no formato escolhido
                Try

                    Select Case Sfd_Save.FilterIndex

                        Case 1

                            '*p Formata o arquivo resultante para excel
                            GXS.SaveXls(Sfd_Save.FileName)

                        Case 2

                            '*p Formata o arquivo resultante para excel
                            GXS.SaveXlsx(Sfd_Save.FileName)

                        Case 3

                            '*p Formata o arquivo resultante para openoffice calc
                            GXS.SaveOds(Sfd_Save.FileName)

                        Case 4

                            Dim Csv_Separator As Char = Nothing
                            GXS.SaveCsv(Sfd_Save.FileName, CType(CInt(Csv_Separator = ";"), GemBox.Spreadsheet.CsvType))

                    End Select

                    System.Windows.Forms.MessageBox.Show("Expotação concluída!", Falcon_Sup.Clas_Main.Default_MessageBox_System, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                Catch ex As Exception

                    System.Windows.Forms.MessageBox.Show("Errp ao gravar o arquivo!" & vbNewLine & ex.Message, Falcon_Sup.Clas_Main.Default_MessageBox_System, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

                End Try

            End With

        End If

    End Sub
    Public Sub Fill_DataGridView(ByVal Query As String, ByRef DataGridView_Owner As System.Windows.Forms.DataGridView)
        '*i Preenchimento completo do DataGridView
        '*o DataGridView
        '*o Query
        '*f System

        '*v Local
        Dim ado_RS As New ADODB.Recordset
        Dim ds_data_set = New System.Data.DataSet("Pesquisa")

        Try

            If Falcon_Sup.Clas_MySQL.Query_Consult(Query, ado_RS, True, True) Then

                If ado_RS.State = ADODB.ObjectStateEnum.adStateOpen Then

                    ds_data_set.Tables.Add("Tabela")
                    For Each Field_Rs As ADODB.Field In ado_RS.Fields : ds_data_set.Tables("Tabela").Columns.Add(Field_Rs.Name, GetType(Object)) : Next
                    Do Until ado_RS.EOF : ds_data_set.Tables("Tabela").Rows.Add(ado_RS.Fields.Cast(Of ADODB.Field).Select(Function(Field_Rs) Field_Rs.Value).ToArray()) : ado_RS.MoveNext() : Loop

                    With DataGridView_Owner

                        .DataSource = ds_data_set
                        .DataMember = "Tabela"

                    End With

                End If

            End If

        Catch ex As Exception

            System.Windows.Forms.MessageBox.Show("Erro:" & vbNewLine & ex.Message, Falcon_Sup.Clas_Main.Default_MessageBox_System, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.RightAlign)

        Finally

            ado_RS = Nothing

        End Try

    End Sub
    Public Sub Fill_DataGrigView_Replace_Headers(ByRef DataGridView_Owner As System.Windows.Forms.DataGridView, ByVal Alias_Value() As String, ByVal Tables() As String, ByVal Schema_Name() As String, ByVal Prefix() As String)
        '*i Com base nos parâmetros passados substitui os cabeçalhos de acordo com o dicionário cadastrado
        '*o Alias traduzido
        '*o Columns datagrid view
        '*F System

        '*v Local
        Dim Istr_Schema_Name As String = String.Empty
        Dim Istr_Column_Name As String = String.Empty
        Dim Istr_Column_Name_Friendly As String = String.Empty
        Dim Istr_Column_Name_Alignment As String = String.Empty
        Dim Istr_Column_Visible As Boolean = False
        Dim lng_Find_Alias As Int32 = 0
        Dim Istr_Type As String = String.Empty

        For Each ColumnDGV As System.Windows.Forms.DataGridViewColumn In DataGridView_Owner.Columns

            If Not Alias_Value Is Nothing Then

                lng_Find_Alias = Array.IndexOf(Alias_Value, Left(ColumnDGV.Name, InStr(ColumnDGV.Name, "_", CompareMethod.Binary)))

                '*p Coluna cujo prefixo não é de nenhum apelido, como uma calculada, mantém o próprio cabeçalho
                If lng_Find_Alias < 0 Then Continue For

                Istr_Column_Name = ColumnDGV.Name.Substring(Alias_Value(lng_Find_Alias).Length)

            Else

                Istr_Column_Name = ColumnDGV.Name

            End If

            Istr_Schema_Name = Clas_Objetos.Get_Schema_Name_Prefix(Schema_Name(lng_Find_Alias))

            Istr_Column_Name_Friendly = Mod_Search_Setting.Get_Column_Friend(Tables(lng_Find_Alias), Istr_Column_Name, Istr_Schema_Name)

            Istr_Column_Name_Alignment = Mod_Search_Setting.Get_Alignment(Tables(lng_Find_Alias), Istr_Column_Name, Istr_Schema_Name)

            '*p Define a visibilidade de acordo com o cadastro de search_setting - aonde fica definido o cabeçalho e se está visível ou não
            Istr_Column_Visible = Mod_Search_Setting.Get_Visible_Grid(Tables(lng_Find_Alias), Istr_Column_Name, Istr_Schema_Name)

            Istr_Type = Mod_Structure_Table.Get_Data_Type(Tables(lng_Find_Alias), Istr_Column_Name, Schema_Name(lng_Find_Alias))

            With ColumnDGV

                If Not Alias_Value Is Nothing Then

                    .HeaderText = CStr(IIf(Istr_Column_Name_Friendly.Trim.Length > 0, Istr_Column_Name_Friendly, Alias_Value(lng_Find_Alias).Replace("_", ".").ToUpper & Istr_Column_Name))

                Else

                    .HeaderText = CStr(IIf(Istr_Column_Name_Friendly.Trim.Length > 0, Istr_Column_Name_Friendly, Istr_Column_Name))

                End If

                Select Case Istr_Column_Name_Alignment.ToUpper

                    Case "C"

                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    Case "D"

                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                    Case Else

                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                End Select

                .Visible = Istr_Column_Visible

                '*p Colocar os tipos corretos de acordo com o datatype pegado da schema
                Select Case Istr_Type.ToLower

                    Case "varchar", "char", "longtext", "text", "enum", "mediumtext", "set", "varbinary"

                        .ValueType = GetType(System.String)

                    Case "bigint", "decimal", "double"

                        .ValueType = GetType(System.Double)

                    Case "int", "tinyint", "smallint", "year"

                        .ValueType = GetType(System.Int32)

                    Case "bit"

                        .ValueType = GetType(System.Boolean)

                    Case "date", "datetime", "time", "timestamp"

                        .ValueType = GetType(System.DateTime)

                    Case Else

                        .ValueType = GetType(System.String)

                End Select

            End With

        Next

    End Sub
    Public Sub Upd_DataGrigView_DisplayIndex(ByRef DataGridView_Owner As System.Windows.Forms.DataGridView)
        '*i Verifica se existe uma configuração de display index cadastrada para esse datagrid view, uma só para cada formulário
        '*o Form
        '*o Campos com exibição modificada >> DataGridView
        '*F System | String

        '*v Local
        Dim Int_Campos_Coluna_DisplayIndex(,) As Int32 = Nothing
        Dim Istr_Form_Name As String = String.Empty
        Dim int_Column_Index As Int32
        Dim DataGridViewOwner As System.Windows.Forms.DataGridView = DataGridView_Owner

        With DataGridViewOwner

            '*p Coletando o nome do formulário que é detentor do componente
            If TypeOf DataGridView_Owner.Parent Is System.Windows.Forms.Form Then

                Istr_Form_Name = DataGridView_Owner.Parent.Name

            ElseIf TypeOf DataGridView_Owner.Parent.Parent Is System.Windows.Forms.Form Then

                Istr_Form_Name = DataGridView_Owner.Parent.Parent.Name

            ElseIf TypeOf DataGridView_Owner.Parent.Parent.Parent Is System.Windows.Forms.Form Then

                Istr_Form_Name = DataGridView_Owner.Parent.Parent.Parent.Name

            ElseIf TypeOf DataGridView_Owner.Parent.Parent.Parent.Parent Is System.Windows.Forms.Form Then

                Istr_Form_Name = DataGridView_Owner.Parent.Parent.Parent.Parent.Name

            End If

            If Istr_Form_Name.Trim.Length > 0 Then

                Int_Campos_Coluna_DisplayIndex = Mod_Cnf_User_Display_Index.Get_Cnf_User_Display_Index_CI_DI(Istr_Form_Name, .Name)

            End If

        End With

        '*p Caso exista configuração de coluna, coloca o parâmetro no datagrid
        If Not Int_Campos_Coluna_DisplayIndex Is Nothing Then

            '(i, 0) = column_index da tabela ou datagrid
            '(i, 1) = display_index da tabela ou datagrid

            For Each int_Column_Index In Enumerable.Range(0, Int_Campos_Coluna_DisplayIndex.GetLength(0)).OrderBy(Function(i) Int_Campos_Coluna_DisplayIndex(i, 1))

                DataGridView_Owner.Columns(Int_Campos_Coluna_DisplayIndex(int_Column_Index, 0)).DisplayIndex = Int_Campos_Coluna_DisplayIndex(int_Column_Index, 1)

            Next

        End If

    End Sub
    Public Sub Save_DataGridView_Display_Index(ByVal DataGridView_Owner As System.Windows.Forms.DataGridView)
        '*i Grava a ordem de exibição das colunas do datagrid view
        '*o Form
        '*o Component
        '*o Column index
        '*o Display index
        '*F System

        For Each Column As System.Windows.Forms.DataGridViewColumn In DataGridView_Owner.Columns

            Call Mod_Cnf_User_Display_Index.Save_Cnf_User_Display_Index(DataGridView_Owner.FindForm.Name, DataGridView_Owner.Name, Column.Index, Column.DisplayIndex)

        Next

    End Sub
    Public Sub Carrega_DataGriView(ByRef pDataGridView As System.Windows.Forms.DataGridView, _
                                   ByVal pstrNome_Tabela As String, _
                                   ByVal pstrCriterio As String, _
                                   ByVal pstr_Nome_Amigavel_Colunas As String(,), _
                                   ByVal pstr_Nome_Colunas_Tabela() As String, _
                                   ByVal pstr_Nome_Colunas_Filtros() As String, _
                                   Optional ByVal pstr_DataBase As String = "", _
                                   Optional ByRef pss_Barra_Progresso_pgb_BarraProgresso As System.Windows.Forms.ToolStripProgressBar = Nothing, _
                                   Optional ByRef pss_Barra_Progresso_pgb_Percentural As System.Windows.Forms.ToolStripStatusLabel = Nothing, _
                                   Optional ByRef pss_Barra_Progresso_pgb_Informativo As System.Windows.Forms.ToolStripStatusLabel = Nothing)
        '*i DataGrid Preenchimento
        '*r Nome do DataGrid >> fixo >> DataGrid a ser preenchido >> DataGrid
        '*r Nome da Tabela >> fixo >> Tabela a ser preenchido >> String
        '*r Nome das colunas >> fixo >> Estrutura das colunas >> String
        '*r Nome dos filtros >> fixo >> Lista de colunas que irão passar por filtragem >> String
        '*r Critério >> fixo >> Comparador SQL da consulta a ser executado para preencher o DataGrid >> String
        '*r Database >> fixo >> Banco de dados que contem os dados a serem exibido pelo DataGrid >> String
        '*f Sistema

        istr_Data_Base = CStr(IIf(pstr_DataBase.Trim <> "", pstr_DataBase, Falcon_Sup.Clas_Main.Integracao.BD_Falcon))

        '*p Nomes das colunas, nomes amigáveis e filtros conforme definido na search setting
        Istr_Nome_Amigavel_Colunas = pstr_Nome_Amigavel_Colunas
        istr_Nome_Colunas_Tabela = pstr_Nome_Colunas_Tabela
        istr_Nome_Colunas_Filtros = pstr_Nome_Colunas_Filtros

        istr_Nome_Tabela = pstrNome_Tabela

        '*p Critério de pesquisa
        istr_Criterio = pstrCriterio

        '*p Chama a função que irá preencher o datagrid e posteriormente aplicar os filtros
        Call Inicializa_DataGridView(pDataGridView, pss_Barra_Progresso_pgb_BarraProgresso, pss_Barra_Progresso_pgb_Percentural, pss_Barra_Progresso_pgb_Informativo)

    End Sub
    Public Sub Carrega_DataGrid_Fill(ByRef pData_Grid_View As System.Windows.Forms.DataGridView, _
                                     ByVal pData_Base_Search_Setting As String, _
                                     ByVal pData_Base_Table As String, _
                                     ByVal pTable_Name As String, _
                                     ByVal pCriterio As String, _
                                     Optional ByVal pCriterio_Fixo As String = "")
        '*i DataGrid Preenchimento
        '*r Nome do DataGrid >> fixo >> DataGrid a ser preenchido >> DataGrid
        '*r Nome da Tabela >> fixo >> Tabela a ser preenchido >> String
        '*r Critério >> fixo >> Comparador SQL da consulta a ser executado para preencher o DataGrid >> String
        '*r Database >> fixo >> Banco de dados que contem os dados a serem exibido pelo DataGrid >> String
        '*f Sistema

        '*v Local
        Dim istr_Query_SQL As String = ""
        Dim istr_Sql1 As String = ""
        Dim pstr_Criterio As String = ""
        Dim pstr_Nome_Amigavel_Colunas(,) As String = Nothing
        Dim pstr_Nome_Colunas_Tabela() As String = Nothing
        Dim pstr_Nome_Colunas_Filtros() As String = Nothing
        Dim pDataGridView As New System.Windows.Forms.DataGridView
        pDataGridView = pData_Grid_View

        If Clas_Pesquisa.Assemble_Columns_Search_Setting(pTable_Name, pstr_Nome_Amigavel_Colunas, pstr_Nome_Colunas_Tabela, pstr_Nome_Colunas_Filtros, CStr(IIf(pData_Base_Table.Contains(Falcon_Sup.Clas_Main.Tables_Prefix), Falcon_Sup.Clas_Main.Tables_Prefix, pData_Base_Table)), Mod_Search_Setting.SS_Visible_Grid, False, False, Nothing, False, False) Then

            '*p Antes de iniciar o preenchimento do datagrid é necessário que carregue com nenhuma linha e coluna, assim não havendo conflito com a carga anterior
            With pDataGridView

                .DataSource = Nothing
                .Columns.Clear()
                .Rows.Clear()

            End With

            '*p Coletando os nomes das colunas para montar a query de consulta, colocando a virgula como separador
            For Each Istr_Nome_Coluna In pstr_Nome_Colunas_Tabela

                istr_Sql1 = istr_Sql1 & _
                    CStr(IIf(istr_Sql1.Trim <> "", ",", "")) & _
                    "`" & Istr_Nome_Coluna.Replace("`", "").Trim & "`"

            Next

            pstr_Criterio = ""

            If Not pCriterio.Trim.Contains("=") Then

                If pCriterio.Trim <> "" Then

                    For Each pstr_Filtro In pstr_Nome_Colunas_Filtros

                        pstr_Criterio = pstr_Criterio & CStr(IIf(pstr_Criterio.Trim <> "", " OR ", "")) & _
                            "`" & pstr_Filtro.Replace("`", "") & "` LIKE ('%" & _
                            Falcon_Sup.Clas_Main.Set_String_MySql(pCriterio, False) & "%') "

                    Next

                    pstr_Criterio = "(" & pstr_Criterio & ")"

                End If

            Else

                pstr_Criterio = pCriterio.Trim

            End If

            '*p Monta a cláusula WHERE com o critério fixo e o critério de pesquisa
            If pCriterio_Fixo.Trim <> "" And pstr_Criterio.Trim <> "" Then

                pstr_Criterio = " WHERE " & pCriterio_Fixo.Trim & " AND " & pstr_Criterio

            ElseIf pCriterio_Fixo.Trim <> "" Then

                pstr_Criterio = " WHERE " & pCriterio_Fixo.Trim

            ElseIf pstr_Criterio.Trim <> "" Then

                pstr_Criterio = " WHERE " & pstr_Criterio.Trim

            End If

            istr_Query_SQL = "SELECT " & istr_Sql1 & " FROM `" & pData_Base_Table.Replace("`", "") & "`.`" & pTable_Name.Replace("`", "") & "`" & pstr_Criterio

            FillDataGrid2(istr_Query_SQL, pDataGridView)

            '*p Coloca os cabeçalhos com nomes amigáveis
            Call AjustarColunas(pDataGridView, pstr_Nome_Amigavel_Colunas)

            '*p Para que o mesmo retorne de volta ao gridview
            pData_Grid_View = pDataGridView

        End If

    End Sub
    Public Sub Carrega_Sub_Tabelas_DataGridVIew(ByRef pData_Grid_View As System.Windows.Forms.DataGridView, _
                                                ByVal pData_Base_Search_Setting As String, _
                                                ByVal pData_Base_Table As String, _
                                                ByVal pTable_Name As String, _
                                                ByVal pCriterio As String, _
                                                Optional ByVal pMetodo_Totaliza As String = "", _
                                                Optional ByRef pss_Barra_Progresso_pgb_BarraProgresso As System.Windows.Forms.ToolStripProgressBar = Nothing, _
                                                Optional ByRef pss_Barra_Progresso_pgb_Percentural As System.Windows.Forms.ToolStripStatusLabel = Nothing, _
                                                Optional ByRef pss_Barra_Progresso_pgb_Informativo As System.Windows.Forms.ToolStripStatusLabel = Nothing)
        '*i DataGrid Preenchimento
        '*r Nome do DataGrid >> fixo >> DataGrid a ser preenchido >> DataGrid
        '*r Nome da Tabela >> fixo >> Tabela a ser preenchido >> String
        '*r Critério >> fixo >> Comparador SQL da consulta a ser executado para preencher o DataGrid >> String
        '*r Database >> fixo >> Banco de dados que contem os dados a serem exibido pelo DataGrid >> String
        '*f Sistema

        '*v Local
        Dim pstr_Nome_Amigavel_Colunas(,) As String = Nothing
        Dim pstr_Nome_Colunas_Tabela() As String = Nothing
        Dim pstr_Nome_Colunas_Filtros() As String = Nothing
        Dim pstr_Table As String = pTable_Name

        If Clas_Pesquisa.Assemble_Columns_Search_Setting(pstr_Table, pstr_Nome_Amigavel_Colunas, pstr_Nome_Colunas_Tabela, pstr_Nome_Colunas_Filtros, CStr(IIf(pData_Base_Table.Contains(Falcon_Sup.Clas_Main.Tables_Prefix), Falcon_Sup.Clas_Main.Tables_Prefix, pData_Base_Table)), Mod_Search_Setting.SS_Visible_Grid, False, False, Nothing, False, False) Then

            '*p Carrega os dados no datagrid
            Call Carrega_DataGriView(pData_Grid_View, pTable_Name, pCriterio, _
                                     pstr_Nome_Amigavel_Colunas, pstr_Nome_Colunas_Tabela, pstr_Nome_Colunas_Filtros, _
                                     pData_Base_Table, pss_Barra_Progresso_pgb_BarraProgresso, pss_Barra_Progresso_pgb_Percentural, _
                                     pss_Barra_Progresso_pgb_Informativo)

            With pData_Grid_View
                '*p Ao final seleciona AllCells para que as colunas fiquem com a largura do conteúdo
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            End With

            '*p É necessário chamar essa função durante o preenchimento do datagrid atráves do botão, pois o mesmo não coincide com a thread aonde o mesmo esta.
            '   por isso o método deve ser passado por parâmetro
            If pMetodo_Totaliza.Trim <> "" Then

                Call CallByName(pData_Grid_View.FindForm, pMetodo_Totaliza, CallType.Method, pData_Grid_View)

            End If

        End If

    End Sub
    Private Sub Inicializa_DataGridView(ByRef pDataGridView As System.Windows.Forms.DataGridView, _
                                        Optional ByRef pss_Barra_Progresso_pgb_BarraProgresso As System.Windows.Forms.ToolStripProgressBar = Nothing, _
                                        Optional ByRef pss_Barra_Progresso_pgb_Percentural As System.Windows.Forms.ToolStripStatusLabel = Nothing, _
                                        Optional ByRef pss_Barra_Progresso_pgb_Informativo As System.Windows.Forms.ToolStripStatusLabel = Nothing)
        '*i DataGrid Preenchimento
        '*r Nome do DataGrid >> fixo >> DataGrid a ser preenchido >> DataGrid
        '*f Sistema

        '*v Local
        Dim pstr_Tipo_Coluna As String = ""
        Dim pstr_Criterio As String = ""
        Dim Istr_Criterio2 As String = ""
        Dim rs As New ADODB.Recordset
        Dim rowArquivo As System.Data.DataRow
        Dim dta_DataTable As New System.Data.DataTable
        Dim dts_DataSet As New System.Data.DataSet

        With pDataGridView

            '*p Antes de iniciar o preenchimento do datagrid é necessário que carregue com nenhuma linha e coluna, assim não havendo conflito com a carga anterior
            .DataSource = Nothing
            .Columns.Clear()
            .Rows.Clear()
            .Refresh()
            .SuspendLayout()

        End With

        '*p Instancia o dataset da coleção virtual de tabelas, aonde será adicionada uma delas com a estrutura do datagrid
        With dts_DataSet

            .Tables.Clear()
            .Tables.Add(dta_DataTable)

            With .Tables(0)

                '*p Carga da estrutura do datagrid
                If .Columns.Count > 0 Then

                    .Columns.Clear()

                End If

                With .Columns
                    '*p Monta a estrutura do datagrid a ser preenchido, para cada campo uma coluna

                    For Each pstr_Nome_Coluna In istr_Nome_Colunas_Tabela

                        pstr_Criterio = pstr_Criterio & CStr(IIf(pstr_Criterio.Trim <> "", ",", "")) & _
                                            "`" & pstr_Nome_Coluna.Replace("`", "").Trim & "`"

                        pstr_Tipo_Coluna = CStr(Falcon_Sup.Clas_Main.GetValorCampoTabela("DATA_TYPE", _
                                                                         Falcon_Sup.Clas_MySQL.MySql_Information_Schema & "." & _
                                                                             Falcon_Sup.Clas_MySQL.MySql_Schema_Columns, _
                                                                         "TABLE_SCHEMA = '" & istr_Data_Base.Replace("`", "") & "' AND " & _
                                                                         "TABLE_NAME = '" & istr_Nome_Tabela & "' AND " & _
                                                                         "COLUMN_NAME = '" & pstr_Nome_Coluna & "'", _
                                                                         "varchar", True))

                        '*p Colocar os tipos corretos de acordo com o datatype pegado da schema
                        Select Case pstr_Tipo_Coluna.ToString.ToLower

                            Case "varchar", "char", "longtext", "text", "enum", "mediumtext", "set", "varbinary"

                                .Add(pstr_Nome_Coluna, GetType(System.String))

                            Case "bigint", "decimal", "double"

                                .Add(pstr_Nome_Coluna, GetType(System.Double))

                            Case "int", "tinyint", "smallint", "year"

                                .Add(pstr_Nome_Coluna, GetType(System.Int32))

                            Case "bit"

                                .Add(pstr_Nome_Coluna, GetType(System.Boolean))

                            Case "date", "datetime", "time", "timestamp"

                                .Add(pstr_Nome_Coluna, GetType(System.DateTime))

                            Case Else

                                .Add(pstr_Nome_Coluna, GetType(System.String))

                        End Select

                    Next

                End With

            End With

            '*p Carga do datagrid
            pDataGridView.DataSource = .Tables(0)

        End With

        With pDataGridView

            '*p Ajuste do datagrid deve ser feito depois de ter sido preenchido, podendo assim ser feito para apontar diretamente para a coluna
            For lngLoopContador = LBound(istr_Nome_Colunas_Tabela) To UBound(istr_Nome_Colunas_Tabela)

                With .Columns(istr_Nome_Colunas_Tabela(lngLoopContador))

                    '*p Deixa os campos não editáveis pelo datagrid
                    .ReadOnly = True

                    '*p Insere os nomes mais amigáveis no cabeçalho em vez dos nomes de colunas provindos tabela
                    .HeaderText = Istr_Nome_Amigavel_Colunas(lngLoopContador, 0)

                    Select Case Istr_Nome_Amigavel_Colunas(lngLoopContador, 1)

                        Case "E"

                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                        Case "C"

                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                        Case "D"

                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    End Select

                End With

            Next

        End With

        If Not istr_Criterio.Trim.Contains("=") Then

            Istr_Criterio2 = istr_Criterio
            istr_Criterio = ""

            If Istr_Criterio2.Trim <> "" Then

                For Each pstr_Nome_Coluna In istr_Nome_Colunas_Filtros

                    istr_Criterio = istr_Criterio & CStr(IIf(istr_Criterio.Trim <> "", " OR ", "")) & _
                        "`" & pstr_Nome_Coluna.Replace("`", "") & "` LIKE ('%" & _
                        Falcon_Sup.Clas_Main.Set_String_MySql(Istr_Criterio2, False) & "%') "

                Next

            End If

        End If

        pstr_Criterio = "SELECT " & pstr_Criterio & " FROM `" & istr_Data_Base.Replace("`", "") & "`.`" & _
             istr_Nome_Tabela.Replace("`", "") & "`" & CStr(IIf(istr_Criterio.Trim <> "", _
                                                                " WHERE " & istr_Criterio.Trim, _
                                                                ""))

        If Falcon_Sup.Clas_MySQL.Query_Consult(pstr_Criterio, rs, True, True) Then

            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then

                If rs.RecordCount > 0 Then

                    '*p Inicia a ProgressBar
                    If Not pss_Barra_Progresso_pgb_BarraProgresso Is Nothing Then
                        Call Falcon_Sup.Mod_Head.Progress_Bars(pss_Barra_Progresso_pgb_BarraProgresso, pss_Barra_Progresso_pgb_Percentural, pss_Barra_Progresso_pgb_Informativo, 0, rs.RecordCount)
                    End If

                    '*p Inicia um loop para carregar os dados

                    With dts_DataSet

                        .Tables(0).BeginLoadData()

                        rowArquivo = .Tables(0).NewRow

                        rowArquivo.Table.Rows.Clear()

                        While Not rs.EOF

                            rowArquivo = .Tables(0).NewRow

                            For Loop_Count_Campos = 0 To rs.Fields.Count - 1

                                rowArquivo(rs.Fields(Loop_Count_Campos).Name) = rs.Fields(Loop_Count_Campos).Value

                            Next

                            dts_DataSet.Tables(0).Rows.Add(rowArquivo)

                            dts_DataSet.AcceptChanges()

                            rs.MoveNext()

                            '*p Efetua a atualização da barra de progresso
                            If Not pss_Barra_Progresso_pgb_BarraProgresso Is Nothing Then
                                Call Falcon_Sup.Mod_Head.Progress_Bars(pss_Barra_Progresso_pgb_BarraProgresso, pss_Barra_Progresso_pgb_Percentural, pss_Barra_Progresso_pgb_Informativo, 1, 0)
                            End If

                        End While

                        .Tables(0).EndLoadData()
                        rowArquivo.Table.Dispose()
                        .Dispose()
                        dta_DataTable.Dispose()

                    End With

                End If

                rs.Close()

            End If

        End If

        pDataGridView.ResumeLayout()

    End Sub
    Private Sub FillDataGrid2(ByVal astrSql As String, ByRef adtgDados As System.Windows.Forms.DataGridView)
        '*i Preenchimento do datagrid com base em um SQL Statement
        '*r Parâmetro 1 >> SQL Statement >> Aonde deve conter o SQL a ser usado para acesso a base de dados para obtenção dos dados
        '*o DataGridView >> DataGridView onde deve ser populado com os dados
        '*f System

        '*v Local
        Dim ado_RS As New ADODB.Recordset

        Try

            Dim ds = New System.Data.DataSet("Pesquisa")

            If Falcon_Sup.Clas_MySQL.Query_Consult(astrSql, ado_RS, True, True) Then
                ds.Tables.Add("Tabela")
                For Each Field_Rs As ADODB.Field In ado_RS.Fields : ds.Tables("Tabela").Columns.Add(Field_Rs.Name, GetType(Object)) : Next
                Do Until ado_RS.EOF : ds.Tables("Tabela").Rows.Add(ado_RS.Fields.Cast(Of ADODB.Field).Select(Function(Field_Rs) Field_Rs.Value).ToArray()) : ado_RS.MoveNext() : Loop

                With adtgDados
                    .DataSource = ds
                    .DataMember = "Tabela"
                End With
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Mensagem do sistema", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.RightAlign)
        End Try

    End Sub
    Private Sub AjustarColunas(ByRef pData_Grid_View As System.Windows.Forms.DataGridView, ByRef pstr_p6(,) As String)
        '*i Renomeia as colunas para os nomes amigáveis de acordo com o array criado com os nomes dos cabeçalhos
        '*o Coluna
        '*f System

        Try

            If pData_Grid_View.Columns.Count = 0 Then

                For intLoopPosto As Int32 = 0 To pstr_p6.GetUpperBound(0)
                    pData_Grid_View.Columns.Add(pstr_p6(intLoopPosto, 0), pstr_p6(intLoopPosto, 0))
                Next

            End If

            For inti_Contador_Coluna As Int32 = 0 To CInt((pstr_p6.Length / 2) - 1)

                '*p Insere os nomes mais amigáveis no cabeçalho em vez dos nomes de colunas provindos tabela
                pData_Grid_View.Columns(inti_Contador_Coluna).HeaderText = pstr_p6(inti_Contador_Coluna, 0)

                Select Case pstr_p6(inti_Contador_Coluna, 1)

                    Case "E"

                        pData_Grid_View.Columns(inti_Contador_Coluna).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft

                    Case "C"

                        pData_Grid_View.Columns(inti_Contador_Coluna).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter

                    Case "D"

                        pData_Grid_View.Columns(inti_Contador_Coluna).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight

                End Select

            Next

        Catch ex As Exception

        End Try

    End Sub
    Public Sub Ts_Sub_Tabelas_Filtro_tsb_Filtro_Click(ByVal sender As Object, ByRef pData_Grid_View As DataGridView, ByRef pBotoes() As ToolStripButton)
        '*i Filtro de Sub Tabelas
        '*o Ao clicar um filtro, automaticamente será associado a bindsource e aplicado o filtro à tabela
        '*f Sistema
        '*r Botão que detem o filtro >> Nome do subprocedimento
        '*o Em que este subprocedimento poderá receber qualquer quantidade de botões que tenha sido cadastrada

        '*v Local
        Dim bnd_Bind_Source As New BindingSource
        Dim str_Criterio_Regiao As String = ""
        Dim str_Criterio_Proprietario As String = ""
        Dim str_Criterio_Tensao As String = ""
        Dim int_Index_Filtro_Urbano As Integer = 0
        Dim int_Index_Filtro_Rural As Integer = 0
        Dim int_Index_Filtro_Distribuidora As Integer = 0
        Dim int_Index_Filtro_Outros As Integer = 0
        Dim int_Index_Filtro_Grupo_Media_Tensao As Integer = 0
        Dim int_Index_Filtro_Grupo_Baixa_Tensao As Integer = 0

        For inti_i = 0 To pBotoes.Length - 1

            Select Case Mid(pBotoes(inti_i).Name.ToString, InStr(pBotoes(inti_i).Name.ToString, "tsb_") + 4).Replace("Qtd_", "").Replace("Km_", "").ToLower

                Case "urbano"

                    int_Index_Filtro_Urbano = inti_i

                Case "rural"

                    int_Index_Filtro_Rural = inti_i

                Case "distribuidora"

                    int_Index_Filtro_Distribuidora = inti_i

                Case "outros"

                    int_Index_Filtro_Outros = inti_i

                Case "grupo_media_tensao"

                    int_Index_Filtro_Grupo_Media_Tensao = inti_i

                Case "grupo_baixa_tensao"

                    int_Index_Filtro_Grupo_Baixa_Tensao = inti_i

            End Select

        Next

        If pBotoes(int_Index_Filtro_Urbano).Name.ToLower.Contains("urbano") Then

            If pBotoes(int_Index_Filtro_Urbano).Checked Then

                If pBotoes(int_Index_Filtro_Urbano).Name = sender.Name Then

                    pBotoes(int_Index_Filtro_Rural).CheckState = CheckState.Unchecked

                End If

                str_Criterio_Regiao = "sg_regiao = 'UB'"

            End If

        End If

        If pBotoes(int_Index_Filtro_Rural).Name.ToLower.Contains("rural") Then

            If pBotoes(int_Index_Filtro_Rural).Checked Then

                If pBotoes(int_Index_Filtro_Rural).Name = sender.Name Then

                    pBotoes(int_Index_Filtro_Urbano).CheckState = CheckState.Unchecked

                End If

                str_Criterio_Regiao = "sg_regiao = 'RU'"

            End If

        End If

        If pBotoes(int_Index_Filtro_Distribuidora).Name.ToLower.Contains("distribuidora") Then

            If pBotoes(int_Index_Filtro_Distribuidora).Checked Then

                If pBotoes(int_Index_Filtro_Distribuidora).Name = sender.Name Then

                    pBotoes(int_Index_Filtro_Outros).CheckState = CheckState.Unchecked

                End If

                str_Criterio_Proprietario = "sg_proprietario= 'PD'"

            End If

        End If

        If pBotoes(int_Index_Filtro_Outros).Name.ToLower.Contains("outros") Then

            If pBotoes(int_Index_Filtro_Outros).Checked Then

                If pBotoes(int_Index_Filtro_Outros).Name = sender.Name Then

                    pBotoes(int_Index_Filtro_Distribuidora).CheckState = CheckState.Unchecked

                End If

                str_Criterio_Proprietario = "sg_proprietario <> 'PD'"

            End If

        End If

        If pBotoes(int_Index_Filtro_Grupo_Media_Tensao).Name.ToLower.Contains("grupo_media_tensao") Then

            If pBotoes(int_Index_Filtro_Grupo_Media_Tensao).Checked Then

                If pBotoes(int_Index_Filtro_Grupo_Media_Tensao).Name = sender.Name Then

                    pBotoes(int_Index_Filtro_Grupo_Baixa_Tensao).CheckState = CheckState.Unchecked

                End If

                str_Criterio_Tensao = "sg_tipo_grupo_tensao= 'MT'"

            End If

        End If


        If pBotoes(int_Index_Filtro_Grupo_Baixa_Tensao).Name.ToLower.Contains("grupo_baixa_tensao") Then

            If pBotoes(int_Index_Filtro_Grupo_Baixa_Tensao).Checked Then

                If pBotoes(int_Index_Filtro_Grupo_Baixa_Tensao).Name = sender.Name Then

                    pBotoes(int_Index_Filtro_Grupo_Media_Tensao).CheckState = CheckState.Unchecked

                End If

                str_Criterio_Tensao = "sg_tipo_grupo_tensao = 'BT'"

            End If

        End If


        With bnd_Bind_Source
            .DataSource = pData_Grid_View.DataSource
            .Filter = String.Join(" and ", New String() {str_Criterio_Regiao, str_Criterio_Proprietario, str_Criterio_Tensao}.Where(Function(Criterio) Criterio.Trim <> ""))

        End With

    End Sub
    Public Sub Totaliza_Sub_Tabelas_DataGridView_ToolStripTextBox_Quantidade(ByRef pData_Grid_View As System.Windows.Forms.DataGridView, ByRef pCampos() As System.Windows.Forms.ToolStripTextBox)
        '*i Pega os dados dos filtros e atualiza a quantidade de acordo com os totalizadores
        '*r ToolstripTextBox >> fixo >> Contem a quantidade total dos registros

        '*v Local
        Dim ind_Qtd_Total As Integer = 0
        Dim ind_Qtd_Urbano As Integer = 0
        Dim ind_Qtd_Rural As Integer = 0
        Dim ind_Qtd_Distribuidora As Integer = 0
        Dim ind_Qtd_Outras As Integer = 0
        Dim ind_Qtd_Grupo_Media_Tensao As Integer = 0
        Dim ind_Qtd_Grupo_Baixa_Tensao As Integer = 0
        Dim int_Qtd(pCampos.Length - 1) As Int64

        '*p Processo de preenchimento dos totalizadores
        For int_i = 0 To pCampos.Length - 1

            Select Case Mid(pCampos(int_i).Name.ToString, InStr(pCampos(int_i).Name.ToString, "txt_") + 4).Replace("Qtd_", "").ToLower

                Case "total"

                    ind_Qtd_Total = int_i

                Case "urbano"

                    ind_Qtd_Urbano = int_i

                Case "rural"

                    ind_Qtd_Rural = int_i

                Case "distribuidora"

                    ind_Qtd_Distribuidora = int_i

                Case "outros"

                    ind_Qtd_Outras = int_i

                Case "grupo_media_tensao"

                    ind_Qtd_Grupo_Media_Tensao = int_i

                Case "grupo_baixa_tensao"

                    ind_Qtd_Grupo_Baixa_Tensao = int_i

            End Select

            int_Qtd(int_i) = 0

        Next

        With pData_Grid_View

            pCampos(ind_Qtd_Total).Text = Format$(.Rows.Count, "#0")

            If .Rows.Count > 0 Then

                For i_contador = 0 To .Rows.Count - 1

                    If pCampos(ind_Qtd_Urbano).Name.Contains("_txt_Qtd_Urbano") Then

                        If .Rows(i_contador).Cells("sg_regiao").Value.ToString = "UB" Then

                            int_Qtd(ind_Qtd_Urbano) += 1

                        End If

                    End If

                    If pCampos(ind_Qtd_Rural).Name.Contains("_txt_Qtd_Rural") Then

                        If .Rows(i_contador).Cells("sg_regiao").Value.ToString = "RU" Then

                            int_Qtd(ind_Qtd_Rural) += 1

                        End If

                    End If

                    If pCampos(ind_Qtd_Distribuidora).Name.Contains("_txt_Qtd_Distribuidora") Then

                        If .Rows(i_contador).Cells("sg_proprietario").Value.ToString = "PD" Then

                            int_Qtd(ind_Qtd_Distribuidora) += 1

                        End If

                    End If

                    If pCampos(ind_Qtd_Outras).Name.Contains("_txt_Qtd_Outros") Then

                        If .Rows(i_contador).Cells("sg_proprietario").Value.ToString <> "PD" Then

                            int_Qtd(ind_Qtd_Outras) += 1

                        End If

                    End If

                    If pCampos(ind_Qtd_Grupo_Media_Tensao).Name.Contains("_txt_Qtd_Grupo_Media_Tensao") Then

                        If .Rows(i_contador).Cells("sg_tipo_grupo_tensao").Value.ToString = "MT" Then

                            int_Qtd(ind_Qtd_Grupo_Media_Tensao) += 1

                        End If

                    End If

                    If pCampos(ind_Qtd_Grupo_Baixa_Tensao).Name.Contains("_txt_Qtd_Grupo_Baixa_Tensao") Then

                        If .Rows(i_contador).Cells("sg_tipo_grupo_tensao").Value.ToString = "BT" Then

                            int_Qtd(ind_Qtd_Grupo_Baixa_Tensao) += 1

                        End If

                    End If

                Next

            End If

        End With

        If pCampos(ind_Qtd_Urbano).Name.Contains("_txt_Qtd_Urbano") Then

            pCampos(ind_Qtd_Urbano).Text = Format$(int_Qtd(ind_Qtd_Urbano), "#0")

        End If

        If pCampos(ind_Qtd_Rural).Name.Contains("_txt_Qtd_Rural") Then

            pCampos(ind_Qtd_Rural).Text = Format$(int_Qtd(ind_Qtd_Rural), "#0")

        End If

        If pCampos(ind_Qtd_Distribuidora).Name.Contains("_txt_Qtd_Distribuidora") Then

            pCampos(ind_Qtd_Distribuidora).Text = Format$(int_Qtd(ind_Qtd_Distribuidora), "#0")

        End If

        If pCampos(ind_Qtd_Outras).Name.Contains("_txt_Qtd_Outros") Then

            pCampos(ind_Qtd_Outras).Text = Format$(int_Qtd(ind_Qtd_Outras), "#0")

        End If

        If pCampos(ind_Qtd_Grupo_Media_Tensao).Name.Contains("_txt_Qtd_Grupo_Media_Tensao") Then

            pCampos(ind_Qtd_Grupo_Media_Tensao).Text = Format$(int_Qtd(ind_Qtd_Grupo_Media_Tensao), "#0")

        End If

        If pCampos(ind_Qtd_Grupo_Baixa_Tensao).Name.Contains("_txt_Qtd_Grupo_Baixa_Tensao") Then

            pCampos(ind_Qtd_Grupo_Baixa_Tensao).Text = Format$(int_Qtd(ind_Qtd_Grupo_Baixa_Tensao), "#0")

        End If

    End Sub
    Public Sub Totaliza_Sub_Tabelas_DataGridView_ToolStripTextBox_Comprimento(ByRef pData_Grid_View As System.Windows.Forms.DataGridView, ByRef pCampos() As System.Windows.Forms.ToolStripTextBox)
        '*i Totaliza o comprimento dos trechos por região e por proprietário

        '*v Local
        Dim pdbl_Total As Double = 0
        Dim pdbl_Urbano As Double = 0
        Dim pdbl_Rural As Double = 0
        Dim pdbl_Distribuidora As Double = 0
        Dim pdbl_Outros As Double = 0

        With pData_Grid_View

            If .Rows.Count > 0 Then

                For i_sintegrais = 0 To .Rows.Count - 1

                    If .Rows(i_sintegrais).Cells("sg_regiao").Value.ToString = "UB" Then

                        pdbl_Urbano = pdbl_Urbano + IIf(IsNumeric(.Rows(i_sintegrais).Cells("vl_comprimento").Value), .Rows(i_sintegrais).Cells("vl_comprimento").Value, 0)

                    ElseIf .Rows(i_sintegrais).Cells("sg_regiao").Value.ToString <> "UB" Then

                        pdbl_Rural = pdbl_Rural + IIf(IsNumeric(.Rows(i_sintegrais).Cells("vl_comprimento").Value), .Rows(i_sintegrais).Cells("vl_comprimento").Value, 0)

                    End If

                    If .Rows(i_sintegrais).Cells("sg_proprietario").Value.ToString = "PD" Then

                        pdbl_Distribuidora = pdbl_Distribuidora + IIf(IsNumeric(.Rows(i_sintegrais).Cells("vl_comprimento").Value), .Rows(i_sintegrais).Cells("vl_comprimento").Value, 0)

                    ElseIf .Rows(i_sintegrais).Cells("sg_proprietario").Value.ToString <> "PD" Then

                        pdbl_Outros = pdbl_Outros + IIf(IsNumeric(.Rows(i_sintegrais).Cells("vl_comprimento").Value), .Rows(i_sintegrais).Cells("vl_comprimento").Value, 0)

                    End If

                    pdbl_Total = pdbl_Total + IIf(IsNumeric(.Rows(i_sintegrais).Cells("vl_comprimento").Value), .Rows(i_sintegrais).Cells("vl_comprimento").Value, 0)

                Next

            End If

        End With

        pCampos(0).Text = Format$(pdbl_Total / 1000, "#,#####0.00000")

        pCampos(1).Text = Format$((pdbl_Urbano / 1000), "#,#####0.00000")

        pCampos(2).Text = Format$((pdbl_Rural / 1000), "#,#####0.00000")

        pCampos(3).Text = Format$((pdbl_Distribuidora / 1000), "#,#####0.00000")

        pCampos(4).Text = Format$((pdbl_Outros / 1000), "#,#####0.00000")

    End Sub

End Module
