' Reads warehouse and patrimony records over ADODB, using SQL built from the configured database
' and table names, and writes the results into WinForms controls. One routine loads the items of a
' warehouse out into a DataGridView. For each row it can also derive a conductor conversion
' factor, a total length and a total weight, and a helper normalizes the comma-separated material
' id list used in its IN clause. Other routines look up patrimony names, find the first patrimony
' detail row for a patrimony, region and model, or fill a form's patrimony id, description and
' dates. Apart from the id-list helper, which throws on bad input, each routine catches its own
' exceptions and shows them in a message box, preferring the last error on the shared ADODB
' connection.
Imports Falcon_Sup
Imports Falcon_Sup.FC_Control
Imports System.ComponentModel
Imports GemBox.Spreadsheet

Partial Public Module Mod_Query
    '''<summary>
    '''Configura o Dmv Saída Det com os materiais de uma saída do almoxarifado.
    '''</summary>
    '''<param name="DataGridView_Owner">DataGridView que receberá as informações dos materiais.</param>
    '''<param name="Id_Out">Identificação da saída do almoxarifado a ser pesquisada.</param>
    '''<param name="Ds_Out">Descrição da saída para que seja visualizada pelo usuário.</param>
    '''<param name="Criterion">Lista de identificações de materiais a serem pesquisados.</param>
    '''<param name="Conductor">Determina se serão calculados o fator de conversão, o comprimento total e o peso total do condutor.</param>
    '''<param name="Id_Prj">Identificação do Projeto ao qual pertence a material.</param>
    '''<param name="Sg_Prj">Sigla do projeto ao qual o material pertence.</param>
    '''<param name="Ds_Prj">Descrição do Projeto</param>  
    Public Sub Set_Dmv_Saida_Det_Almoxarifado_Dwg(ByRef DataGridView_Owner As DataGridView, ByVal Id_Out As Double, ByVal Ds_Out As String, ByVal Criterion As String, Optional ByVal Conductor As Boolean = True, Optional ByVal Id_Prj As Double = 0, Optional ByVal Sg_Prj As String = "", Optional ByVal Ds_Prj As String = "")
        ' Holds the id of the previous row, so the conversion-factor lookup runs only when the id
        ' changes; starting at 0 means the first non-zero id always triggers a lookup.
        Dim Id_Material As Double = 0
        Dim Ds_Material As String = String.Empty
        Dim Un_Material As String = String.Empty

        ' Values read from the current row; the conductor totals below are derived from Qt_Out
        ' alone.
        Dim Qt_Required As Double = 0
        Dim Qt_Out As Double = 0
        Dim Qt_Devolved As Double = 0
        ' Kept across loop iterations, so consecutive rows with the same material id reuse the
        ' factor fetched for the first of them.
        Dim Vl_Fator_Conversao As Double = 0
        Dim Vl_Total_Comprimento As Double = 0
        Dim Vl_Total_KG As Double = 0

        Dim SQL As String = String.Empty
        Dim Recordset_Owner As New ADODB.Recordset
        Try
            '__________________________________________________________________________________________________
            If Id_Out > 0 Then
                ' The IN list comes from Get_Id_List_Criterion, which turns an empty criterion
                ' into NULL so no rows match, and throws on a non-numeric id; that exception lands
                ' in the Catch below. Ordering by id_material keeps equal ids adjacent, which the
                ' once-per-id factor lookup depends on.
                SQL = "SELECT `id_material`, `descricao`, `unidade`, `quantidade_requisitada`, `quantidade_saida`, `quantidade_devolvida` " & vbCrLf & _
                    "FROM `" & Clas_Main.Integracao.BD_Almox.Replace("`", "") & "`.`saida_det` " & vbCrLf & _
                    "WHERE `id_saida` = " & CStr(Id_Out) & " AND `id_material` IN(" & Get_Id_List_Criterion(Criterion) & ") " & _
                    "ORDER BY `id_material` ASC "
                If Clas_MySQL.Query_Consult(SQL, Recordset_Owner, True, True) = True Then
                    With Recordset_Owner
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            ' An open but empty result shows the error message below instead of
                            ' filling the grid.
                            If .RecordCount > 0 Then
                                Do Until .EOF = True
                                    ' A DBNull id counts as 0 here and in the cell written below.
                                    If IIf(IsDBNull(.Fields("id_material").Value) = True, 0, .Fields("id_material").Value) <> Id_Material Then
                                        Id_Material = IIf(IsDBNull(.Fields("id_material").Value) = True, 0, .Fields("id_material").Value)
                                        If Conductor Then
                                            ' The factor is first searched as a phase conductor in
                                            ' the conductor segment table of BD_Falcon, with 0
                                            ' returned when no segment matches.
                                            Vl_Fator_Conversao = CType(Get_Value_Field_Table("vl_fator_conversao_fase", Clas_Objetos.CO_Table_Segmento_Condutor, "`id_material_almox_fase` = " & Id_Material, 0, Clas_Main.Integracao.BD_Falcon, False, False), Double)
                                            ' A 0 result falls back to the neutral column of the
                                            ' same table; if both miss, the factor stays 0 and the
                                            ' totals below become 0.
                                            If Vl_Fator_Conversao = 0 Then
                                                Vl_Fator_Conversao = CType(Get_Value_Field_Table("vl_fator_conversao_neutro", Clas_Objetos.CO_Table_Segmento_Condutor, "`id_material_almox_neutro` = " & Id_Material, 0, Clas_Main.Integracao.BD_Falcon, False, False), Double)
                                            End If
                                        End If
                                    End If
                                    ' Every field is reread for each row, with DBNull mapped to 0
                                    ' or an empty string, so a null quantity shows as 0 rather
                                    ' than raising.
                                    Id_Material = IIf(IsDBNull(.Fields("id_material").Value) = True, 0, .Fields("id_material").Value)
                                    Ds_Material = IIf(IsDBNull(.Fields("descricao").Value) = True, "", .Fields("descricao").Value)
                                    Un_Material = IIf(IsDBNull(.Fields("unidade").Value) = True, "", .Fields("unidade").Value)
                                    Qt_Required = IIf(IsDBNull(.Fields("quantidade_requisitada").Value) = True, 0, .Fields("quantidade_requisitada").Value)
                                    Qt_Out = IIf(IsDBNull(.Fields("quantidade_saida").Value) = True, 0, .Fields("quantidade_saida").Value)
                                    Qt_Devolved = IIf(IsDBNull(.Fields("quantidade_devolvida").Value) = True, 0, .Fields("quantidade_devolvida").Value)
                                    With DataGridView_Owner
                                        ' The row is added with one "0" cell and then filled by
                                        ' column name, so the grid must define every column named
                                        ' below. NewRowIndex - 1 points at the row just added,
                                        ' which sits directly above the grid's new-row
                                        ' placeholder; this relies on that placeholder being
                                        ' present.
                                        .Rows.Add(New String() {CStr(0)})
                                        .Rows(.NewRowIndex - 1).Cells("id").Value = 0
                                        .Rows(.NewRowIndex - 1).Cells("id_parent").Value = 0
                                        .Rows(.NewRowIndex - 1).Cells("id_prj").Value = Id_Prj
                                        .Rows(.NewRowIndex - 1).Cells("sg_prj").Value = Sg_Prj
                                        .Rows(.NewRowIndex - 1).Cells("ds_prj").Value = Ds_Prj
                                        .Rows(.NewRowIndex - 1).Cells("id_saida_almox").Value = Id_Out
                                        .Rows(.NewRowIndex - 1).Cells("ds_saida_almox").Value = Ds_Out
                                        .Rows(.NewRowIndex - 1).Cells("id_material").Value = Id_Material
                                        .Rows(.NewRowIndex - 1).Cells("descricao").Value = Ds_Material
                                        .Rows(.NewRowIndex - 1).Cells("unidade").Value = Un_Material
                                        .Rows(.NewRowIndex - 1).Cells("quantidade_requisitada").Value = Qt_Required
                                        .Rows(.NewRowIndex - 1).Cells("quantidade_saida").Value = Qt_Out
                                        .Rows(.NewRowIndex - 1).Cells("quantidade_devolvida").Value = Qt_Devolved
                                        ' Example for "MT": Qt_Out 100 with factor 0.5 gives
                                        ' length 100 and weight 50. For "KG": Qt_Out 50 with
                                        ' factor 0.5 gives weight 50 and length 100, while factor
                                        ' 0 gives length 0 instead of dividing by zero. Any other
                                        ' unit gives 0 for both. The comparison is exact, so "mt"
                                        ' falls into the last case.
                                        If Conductor Then
                                            .Rows(.NewRowIndex - 1).Cells("vl_fator_conversao").Value = Vl_Fator_Conversao
                                            If Un_Material = "MT" Then
                                                Vl_Total_Comprimento = Qt_Out
                                                Vl_Total_KG = Qt_Out * Vl_Fator_Conversao
                                            ElseIf Un_Material = "KG" Then
                                                Vl_Total_KG = Qt_Out
                                                Vl_Total_Comprimento = If(Vl_Fator_Conversao <> 0, Qt_Out / Vl_Fator_Conversao, 0)
                                            Else
                                                Vl_Total_KG = 0
                                                Vl_Total_Comprimento = 0
                                            End If
                                            .Rows(.NewRowIndex - 1).Cells("vl_total_comprimento").Value = Vl_Total_Comprimento
                                            .Rows(.NewRowIndex - 1).Cells("vl_total_kg").Value = Vl_Total_KG
                                        End If
                                        ' Repaints the grid after each added row.
                                        .Update()
                                    End With
                                    .MoveNext()
                                Loop
                                ' Sizing modes are set once, after the loop, so the columns fit
                                ' every loaded cell.
                                With DataGridView_Owner
                                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                                    .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
                                End With
                            Else
                                MessageBox.Show("Inválido: A requisição não existe ou não possui o código do material a instalar!", Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                            ' Closing happens only inside the open-state branch; a recordset that
                            ' never opened is just released in Finally.
                            .Close()
                        End If
                    End With
                End If
            End If
            '__________________________________________________________________________________________________
        Catch Exc As Exception
            ' When the connection holds provider errors, the last one's description is shown;
            ' otherwise the .NET exception message is shown, so only one message appears.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                If .Errors.Count <= 0 Then MessageBox.Show("Erro: " & Exc.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End With
            '__________________________________________________________________________________________________
        Finally
            Recordset_Owner = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Builds the comma-separated numeric list used in an SQL IN clause. Each item is trimmed of
    ''' spaces and surrounding quotes, empty items are skipped, and the rest must parse as an
    ''' invariant-culture number. Example: "'12', 7 ,,\"3.5\"" gives "12, 7, 3.5", while an item
    ''' such as "a1" throws ArgumentException with that text in the message.
    ''' </summary>
    Private Function Get_Id_List_Criterion(ByVal Criterion As String) As String
        Dim Ids As New List(Of String)
        Dim Value As Double = 0
        For Each Item As String In If(Criterion, String.Empty).Split(","c)
            ' Trimming spaces, then quotes, then spaces again accepts both " '12' " and "' 12 '".
            Dim Text As String = Item.Trim().Trim("'"c, """"c).Trim()
            If Text.Length = 0 Then Continue For
            ' NumberStyles.Float allows a sign, decimal point and exponent but no thousands
            ' separator, so "1e3" is accepted and "1,000" is already split into two items by the
            ' comma.
            If Not Double.TryParse(Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Value) Then
                Throw New ArgumentException("Identificação de material inválida: " & Text)
            End If
            ' Re-emitting the parsed value puts only digits, a sign and a period decimal into the
            ' SQL; "012" becomes "12" and "1e3" becomes "1000".
            Ids.Add(Value.ToString(Globalization.CultureInfo.InvariantCulture))
        Next
        ' Returns "NULL" when Criterion is Nothing, empty or only separators, so "IN(NULL)" matches no rows.
        If Ids.Count = 0 Then Return "NULL"
        Return String.Join(", ", Ids)
    End Function
    ''' <summary>
    ''' Looks up the sigla and descricao of a patrimony and of a meter equipment through
    ''' Get_Value_Field_Table, each filtered only by `id`, with "" as the default when no row
    ''' matches.
    ''' </summary>
    Public Sub Insert_Pat_Eq_Medidor(ByVal Id_Eq_Medidor As Double, ByVal Id_Pat As Double)
        Dim SQL As String = String.Empty
        Dim Ok As Boolean = False
        Dim Criterion As String = String.Empty
        Dim Sg_Pat As String = String.Empty
        Dim Ds_Pat As String = String.Empty
        Dim Sg_Eq_Medidor As String = String.Empty
        Dim Ds_Eq_Medidor As String = String.Empty
        Try
            ' The table argument starts with a backtick and has any other backticks removed from
            ' the configured table name.
            Sg_Pat = Get_Value_Field_Table("`sigla`", "`" & Clas_Objetos.CO_Table_Pat.Replace("`", ""), "`id` = " & Id_Pat, "", "", False, False)
            Ds_Pat = Get_Value_Field_Table("`descricao`", "`" & Clas_Objetos.CO_Table_Pat.Replace("`", ""), "`id` = " & Id_Pat, "", "", False, False)
            Sg_Eq_Medidor = Get_Value_Field_Table("`sigla`", "`" & Clas_Objetos.CO_Table_Eq_Medidor.Replace("`", ""), "`id` = " & Id_Eq_Medidor, "", "", False, False)
            Ds_Eq_Medidor = Get_Value_Field_Table("`descricao`", "`" & Clas_Objetos.CO_Table_Eq_Medidor.Replace("`", ""), "`id` = " & Id_Eq_Medidor, "", "", False, False)
        Catch Exc As Exception
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                If .Errors.Count <= 0 Then MessageBox.Show("Erro: " & Exc.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End With
        End Try
    End Sub
    '''<summary>
    '''Busca algum registro DET de um patrimônio.
    '''</summary>
    '''<param name="Id_Pat">Identificação do patrimônio a ser pesquisado.</param>
    '''<returns>Retorna o valor da chave do registro encotrado ou um vazio.</returns>
    '''<remarks>
    ''' Versão: 1.0.0
    ''' Data: 06/11/2010
    ''' UP: 18/08/2015
    ''' </remarks>
    Public Function Get_Id_Pat_Det_Movement(ByVal Id_Pat As Double, ByVal Id_Region As Long, ByVal Type_Model As String) As Double
        Dim Id As Double = 0
        Dim SQL As String = String.Empty
        Dim Recordset_Owner As New ADODB.Recordset
        Try
            ' A patrimony id or region of 0 or less, or a blank model, skips the query and leaves
            ' the result at 0.
            If Id_Pat > 0 AndAlso Id_Region > 0 AndAlso Type_Model.Trim.Length > 0 Then
                ' Queries the detail table, whose name is the patrimony table name with "_det"
                ' appended, and ANDs together the three criteria built by the helper functions.
                ' ORDER BY `id` with LIMIT 0, 1 returns the lowest matching id.
                SQL = "SELECT `id`, `id_pat`, `id_regiao`, `modelo_ordem_bd_vida` " & vbCrLf & _
                "FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Pat.Replace("`", "") & "_det` " & vbCrLf & _
                "WHERE " & Get_Criterion_Patrimony(Id_Pat) & vbCrLf & " AND " & Get_Criterion_Region(Id_Region) & vbCrLf & _
                " AND " & Get_Criterion_Pat_Model(Type_Model) & vbCrLf & _
                "ORDER BY `id` ASC LIMIT 0, 1"
                If Clas_MySQL.Query_Consult(SQL, Recordset_Owner, True, True) = True Then
                    With Recordset_Owner
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            If .RecordCount > 0 Then
                                ' A DBNull id is returned as 0, the same value returned when
                                ' nothing matches.
                                Id = IIf(IsDBNull(.Fields("id").Value) = True, 0, .Fields("id").Value)
                            End If
                            .Close()
                        End If
                    End With
                End If
            End If
            ' Callers cannot tell "no match" from "error" by the return value, because both give
            ' 0; on error the message box is the only difference.
            Get_Id_Pat_Det_Movement = Id
        Catch Exc As Exception
            '_____________________________________________________________________________________________________________
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                If .Errors.Count <= 0 Then MessageBox.Show("Erro: " & Exc.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End With
            '_____________________________________________________________________________________________________________
            Get_Id_Pat_Det_Movement = 0
        Finally
            Recordset_Owner = Nothing
        End Try
    End Function
    '''<summary>
    '''Preenche as datas de início e de término de um patrimônio automaticamente com base na identificação do mesmo.
    '''</summary>
    '''<param name="Form_Owner">Formulário ao qual possui o patrimônio.</param>
    '''<param name="Id">Identificação do patrimônio a ser pesquisado.</param>
    '''<param name="Active">Determina se o patrimônio será ativo apenas.</param>
    '''<param name="Date_Time_Picker">Determina se as datas serão apresentadas em DateTimePicker ou em caixas de texto.</param>
    '''<remarks>
    ''' Versão: 1.0.0
    ''' Data: 23/02/2016
    ''' </remarks>
    Public Sub Set_Pat_Period(ByVal Form_Owner As Form, ByVal Id As Double, Optional Active As Boolean = True, Optional Date_Time_Picker As Boolean = True)
        Dim SQL As String = String.Empty
        Dim Recordset_Owner As New ADODB.Recordset
        Try
            ' With Active set, the ativo = 1 filter makes an inactive patrimony return no row, and
            ' the form is then left untouched.
            SQL = "SELECT `id`, `descricao`, `dt_inicio`, `dt_termino` FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Pat.Replace("`", "") & "` " & vbCrLf & _
                "WHERE `id` = " & CStr(Id) & vbCrLf & IIf(Active = True, " AND `ativo` = 1 ", " ")
            If Clas_MySQL.Query_Consult(SQL, Recordset_Owner, True, True) = True Then
                With Recordset_Owner
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            ' Controls are found by name on Form_Owner: the Dtp_ pickers when
                            ' Date_Time_Picker is set, otherwise the Txt_ text boxes filled as
                            ' dd/MM/yyyy. A null date falls back to Now; in text mode a null
                            ' dt_inicio shows today's date.
                            If Date_Time_Picker Then
                                Clas_Objetos.Set_Value_Field_Value_DateTimePicker(Form_Owner, "Dtp_Dt_Inicio", IIf(IsDBNull(.Fields("dt_inicio").Value) = True, Now, .Fields("dt_inicio").Value))
                                Clas_Objetos.Set_Value_Field_Value_DateTimePicker(Form_Owner, "Dtp_Dt_Termino", IIf(IsDBNull(.Fields("dt_termino").Value) = True, Now, .Fields("dt_termino").Value))
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Inicio", Format(IIf(IsDBNull(.Fields("dt_inicio").Value) = True, Now, .Fields("dt_inicio").Value), "dd/MM/yyyy"))
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Termino", Format(IIf(IsDBNull(.Fields("dt_termino").Value) = True, Now, .Fields("dt_termino").Value), "dd/MM/yyyy"))
                            End If
                        End If
                        ' Unlike Set_Pat_Id, a missing row does not clear the date controls, so
                        ' they keep their earlier values.
                        .Close()
                    End If
                End With
            End If
        Catch Exc As Exception
            '__________________________________________________________________________________________________
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                If .Errors.Count <= 0 Then MessageBox.Show("Erro: " & Exc.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End With
            '__________________________________________________________________________________________________
        Finally
            Recordset_Owner = Nothing
        End Try
    End Sub
    '''<summary>
    '''Preenche os dados de um patrimônio automaticamente com base na identificação e a uma data.
    '''</summary>
    '''<param name="Form_Owner">Formulário ao qual possui o patrimônio.</param>
    '''<param name="Date_Value">Data a ser pesquisado o patrimônio, logo, o patrimônio em que o valor foi passado entre a data de início e o 
    ''' término dele.</param>
    '''<param name="Id">Identificação do patrimônio a ser pesquisado, ao setar 0, o sistema pesquisa o patrimônio com base na data.</param>
    '''<param name="Active">Determina se o patrimônio será ativo apenas, nos cenário de registro de entrada e saída de materiais esta será 
    ''' bastante útil, dado que ao setar 0, o sistema seta o patrimônio para o caso da entrada em que os patrimônio para uma determinada 
    ''' data podem não ser ativos.</param>
    '''<param name="Id_Type_Patrimony">Determina o tipo de patrimônio a ser apresentado com base no tipo do patrimônio e o tipo de material 
    ''' da família.</param>
    '''<remarks>
    ''' Versão: 1.0.0
    ''' Data: 23/02/2016
    ''' UP: 09/03/2016
    ''' </remarks>
    Public Sub Set_Pat_Id(ByVal Form_Owner As Form, ByVal Date_Value As DateTime, Optional ByVal Active As Boolean = True, Optional ByVal Id As Double = 0, Optional ByVal Id_Type_Patrimony As Double = 0)
        Dim SQL As String = String.Empty
        Dim Recordset_Owner As New ADODB.Recordset
        Try
            ' An Id of 0 selects by the period criterion built from Date_Value; any other Id
            ' filters on `id` alone, and Date_Value is ignored. An Id_Type_Patrimony above 0 adds
            ' a type filter. The lowest matching id wins when several patrimonies cover the date.
            SQL = "SELECT `id`, `descricao`, `dt_inicio`, `dt_termino` FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Pat.Replace("`", "") & "` " & vbCrLf & _
                "WHERE " & IIf(Id = 0, Get_Criterion_Period_Pat(Date_Value), " `id` = " & CStr(Id)) & vbCrLf & IIf(Active = True, " AND `ativo` = 1 ", " ") & _
                IIf(Id_Type_Patrimony > 0, " AND " & Get_Criterion_Id_Patrimony_In_Id_Type_Patrimony(Id_Type_Patrimony), "") & " ORDER BY `id` ASC LIMIT 0, 1"
            If Clas_MySQL.Query_Consult(SQL, Recordset_Owner, True, True) = True Then
                With Recordset_Owner
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            ' Fills the id, description and both dates, formatting dates as
                            ' dd/MM/yyyy and falling back to Now for a null date.
                            Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Pat", IIf(IsDBNull(.Fields("id").Value) = True, 0, .Fields("id").Value))
                            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Pat", IIf(IsDBNull(.Fields("descricao").Value) = True, "", .Fields("descricao").Value))
                            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Inicio", Format(IIf(IsDBNull(.Fields("dt_inicio").Value) = True, Now, .Fields("dt_inicio").Value), "dd/MM/yyyy"))
                            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Termino", Format(IIf(IsDBNull(.Fields("dt_termino").Value) = True, Now, .Fields("dt_termino").Value), "dd/MM/yyyy"))
                        Else
                            ' With no match, the form is reset to id 0, an empty description and
                            ' "01/01/1900" for both dates, so values from an earlier patrimony do
                            ' not remain; a query that fails to open leaves the form unchanged.
                            Clas_Objetos.Set_Value_Field_Id(Form_Owner, "Txt_Id_Pat", 0)
                            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Pat", "")
                            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Inicio", "01/01/1900")
                            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Dt_Termino", "01/01/1900")
                        End If
                        .Close()
                    End If
                End With
            End If
        Catch Exc As Exception
            '__________________________________________________________________________________________________
            With Clas_MySQL.Adodb_Connection
                ' The same error reporting as the other routines: the connection's last provider
                ' error if there is one, otherwise the exception message.
                If .Errors.Count > 0 Then MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                If .Errors.Count <= 0 Then MessageBox.Show("Erro: " & Exc.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End With
            '__________________________________________________________________________________________________
        Finally
            Recordset_Owner = Nothing
        End Try
    End Sub

End Module
