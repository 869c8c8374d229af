' Checks that the phase and neutral wire materials of a conductor record appear in a warehouse
' requisition, and that the requisition quantity of each matches the conductor's total length.
' Each failure appends a Portuguese message to Mod_Warehouse_Report.Message_Report. The two public
' overloads branch the same way: one reads the requisition lines from a DataGridView, the other
' queries the `saida_det` table of the warehouse database by requisition id. Each overload first
' runs the code check for its source and then, only if every given code was found, the quantity
' lookup for that same source. Messages come from read-only properties that embed the lowercased
' table description, and Set_Message joins them with ";" separators.
Imports Falcon_Sup

Public Module Mod_Warehouse_Requisition
    ''' <summary>
    ''' Backing field for Message_Requisition only; the validation routines in this module write
    ''' their messages to Mod_Warehouse_Report.Message_Report instead.
    ''' </summary>
    Private _str_message As String = String.Empty

    ''' <summary>
    ''' Método de validação de itens relacionados ao almoxarifado (requisição) inseridos na tabela de dmcv
    ''' </summary>
    ''' <param name="table_Name">Tabela default do BD</param>
    ''' <param name="Id">Id da tabela default</param>
    ''' <param name="Id_Material_Phase">Código do materia do fio fase</param>
    ''' <param name="Id_Material_Neutral">Código do material do fio neutro</param>
    ''' <param name="Vl_Total_Length">Comprimento total do condutor</param>
    ''' <param name="DataGridView_Owner">Data Grid com as informações da requisição informada</param>
    Public Sub Valid_Warehouse_Conductor_Requisition(ByVal Table_Name As String, ByVal Id As Double, ByVal Id_Material_Phase As Double,
                                                     ByVal Id_Material_Neutral As Double, ByVal Vl_Total_Length As Double,
                                                     ByRef DataGridView_Owner As DataGridView)
        Dim qtde As Double = 0
        Dim valid As Boolean = False
        ' Builds the table label used in every message. For example, "ramal_dmv" becomes "ramal"
        ' for the comment lookup; a comment of "Cadastro de Ramal" then yields "ramal". Both
        ' Replace calls remove every occurrence, not just a prefix or suffix, and the "Cadastro de
        ' " match is case-sensitive.
        Dim str_Table_Name As String = Mod_Structure_Table.Get_Table_Comment(Table_Name.Replace("_dmv", ""), Clas_Main.Integracao.BD_Falcon).Replace("Cadastro de ", "").ToLower
        ' A record without an id returns silently, so no message at all is added.
        If Id > 0 Then
            ' An empty grid means no requisition was given, which is reported by the message at
            ' the matching Else further down.
            If DataGridView_Owner.RowCount > 0 Then
                ' When neither wire has a material code, only the missing-relationship message is
                ' added and no requisition lookup happens.
                If Id_Material_Phase > 0 OrElse Id_Material_Neutral > 0 Then
                    ' Because the check above ensures at least one code is positive, equal codes
                    ' here mean both wires share one positive code. That code is checked once and
                    ' reported with the combined phase-and-neutral message.
                    If Id_Material_Phase = Id_Material_Neutral Then
                        valid = Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Material_Phase, DataGridView_Owner)
                        If Not valid Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Phase_Neutral(str_Table_Name))
                    ElseIf Id_Material_Phase > 0 AndAlso Id_Material_Neutral = 0 Then
                        valid = Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Material_Phase, DataGridView_Owner)
                        If Not valid Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Phase(str_Table_Name))
                    ElseIf Id_Material_Neutral > 0 AndAlso Id_Material_Phase = 0 Then
                        valid = Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Material_Neutral, DataGridView_Owner)
                        If Not valid Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Neutral(str_Table_Name))
                    Else
                        ' Reached only when both codes are positive and different. Each code is
                        ' checked on its own and can add its own message, so valid ends True only
                        ' when both are found.
                        If Id_Material_Phase > 0 Then
                            valid = Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Material_Phase, DataGridView_Owner)
                            If Not valid Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Phase(str_Table_Name))
                        End If
                        If Id_Material_Neutral > 0 Then
                            ' In a single-line If, both statements after Then are conditional. A
                            ' neutral failure therefore clears valid and adds its message, while a
                            ' neutral success leaves any earlier phase failure in place.
                            If Not Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Material_Neutral, DataGridView_Owner) Then valid = False : Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Neutral(str_Table_Name))
                        End If
                    End If
                    'se valido, verificar quantidade do fio
                    If valid Then
                        ' The quantity branches mirror the code branches. Each material's quantity
                        ' is compared exactly (Double <>) with the whole conductor length. For
                        ' example, a requisition quantity of 35 against a length of 35.5 adds a
                        ' message; a shared phase/neutral code is compared once, not twice.
                        If Id_Material_Phase = Id_Material_Neutral Then
                            qtde = Get_Quantity_Material_Requisition(Id_Material_Phase, DataGridView_Owner)
                            If qtde <> Vl_Total_Length Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Quantity_Phase_Neutral(str_Table_Name))
                        ElseIf Id_Material_Phase > 0 AndAlso Id_Material_Neutral = 0 Then
                            qtde = Get_Quantity_Material_Requisition(Id_Material_Phase, DataGridView_Owner)
                            If qtde <> Vl_Total_Length Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Quantity_Phase(str_Table_Name))
                        ElseIf Id_Material_Neutral > 0 AndAlso Id_Material_Phase = 0 Then
                            qtde = Get_Quantity_Material_Requisition(Id_Material_Neutral, DataGridView_Owner)
                            If qtde <> Vl_Total_Length Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Quantity_Neutral(str_Table_Name))
                        Else
                            If Id_Material_Phase > 0 Then
                                qtde = Get_Quantity_Material_Requisition(Id_Material_Phase, DataGridView_Owner)
                                If qtde <> Vl_Total_Length Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Quantity_Phase(str_Table_Name))
                            End If
                            If Id_Material_Neutral > 0 Then
                                qtde = Get_Quantity_Material_Requisition(Id_Material_Neutral, DataGridView_Owner)
                                If qtde <> Vl_Total_Length Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Quantity_Neutral(str_Table_Name))
                            End If
                        End If
                    End If
                Else
                    Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Relation_Material(str_Table_Name))
                End If
            Else
                Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Not_Found_Material)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Método de validação de itens relacionados ao almoxarifado (requisição) inseridos na tabela de dmcv
    ''' </summary>
    ''' <param name="table_Name">Tabela default do BD</param>
    ''' <param name="Id">Id da tabela default</param>
    ''' <param name="Id_Requisition">Id da requisição do almoxarifado</param>
    ''' <param name="Id_Material_Phase">Código do materia do fio fase</param>
    ''' <param name="Id_Material_Neutral">Código do material do fio neutro</param>
    ''' <param name="Vl_Total_Length">Comprimento total do condutor</param>
    Public Sub Valid_Warehouse_Conductor_Requisition(ByVal Table_Name As String, ByVal Id As Double, ByVal Id_Requisition As Double,
                                                    ByVal Id_Material_Phase As Double, ByVal Id_Material_Neutral As Double,
                                                    ByVal Vl_Total_Length As Double)
        Dim qtde As Double = 0
        Dim valid As Boolean = False
        ' Same label derivation as the grid overload, so both overloads produce identical message
        ' text for the same table.
        Dim str_Table_Name As String = Mod_Structure_Table.Get_Table_Comment(Table_Name.Replace("_dmv", ""), Clas_Main.Integracao.BD_Falcon).Replace("Cadastro de ", "").ToLower
        If Id > 0 Then
            ' The requisition id takes the place of the grid row count. Zero or a negative id is
            ' reported as "requisition not given" instead of being looked up.
            If Id_Requisition > 0 Then
                If Id_Material_Phase > 0 OrElse Id_Material_Neutral > 0 Then
                    ' Same branch structure as the grid overload, but each code is looked up in
                    ' the database for this requisition rather than searched in grid rows.
                    If Id_Material_Phase = Id_Material_Neutral Then
                        valid = Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Requisition, Id_Material_Phase)
                        If Not valid Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Phase_Neutral(str_Table_Name))
                    ElseIf Id_Material_Phase > 0 AndAlso Id_Material_Neutral = 0 Then
                        valid = Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Requisition, Id_Material_Phase)
                        If Not valid Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Phase(str_Table_Name))
                    ElseIf Id_Material_Neutral > 0 AndAlso Id_Material_Phase = 0 Then
                        valid = Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Requisition, Id_Material_Neutral)
                        If Not valid Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Neutral(str_Table_Name))
                    Else
                        If Id_Material_Phase > 0 Then
                            valid = Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Requisition, Id_Material_Phase)
                            If Not valid Then Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Phase(str_Table_Name))
                        End If
                        If Id_Material_Neutral > 0 Then
                            If Not Mod_Warehouse_Requisition.IsValid_Material_Requisition(Id_Requisition, Id_Material_Neutral) Then valid = False : Call Mod_Warehouse_Requisition.Set_Message(Mod_Warehouse_Requisition.Message_Code_Neutral(str_Table_Name))
                        End If
                    End If
                    ' As in the grid overload, the quantities are compared only when every code given was found.
                    If valid Then
                        If Id_Material_Phase = Id_Material_Neutral Then
                            ' The stored quantity is read per requisition and material. The
                            ' Get_Quantity_Material_Requisition overload is chosen by argument
                            ' order: (requisition, material) here versus (material, grid) in the
                            ' grid overload.
                            qtde = Get_Quantity_Material_Requisition(Id_Requisition, Id_Material_Phase)
                            If qtde <> Vl_Total_Length Then Call Set_Message(Message_Quantity_Phase_Neutral(str_Table_Name))
                        ElseIf Id_Material_Phase > 0 AndAlso Id_Material_Neutral = 0 Then
                            qtde = Get_Quantity_Material_Requisition(Id_Requisition, Id_Material_Phase)
                            If qtde <> Vl_Total_Length Then Call Set_Message(Message_Quantity_Phase(str_Table_Name))
                        ElseIf Id_Material_Neutral > 0 AndAlso Id_Material_Phase = 0 Then
                            qtde = Get_Quantity_Material_Requisition(Id_Requisition, Id_Material_Neutral)
                            If qtde <> Vl_Total_Length Then Call Set_Message(Message_Quantity_Neutral(str_Table_Name))
                        Else
                            If Id_Material_Phase > 0 Then
                                qtde = Get_Quantity_Material_Requisition(Id_Requisition, Id_Material_Phase)
                                If qtde <> Vl_Total_Length Then Call Set_Message(Message_Quantity_Phase(str_Table_Name))
                            End If
                            If Id_Material_Neutral > 0 Then
                                qtde = Get_Quantity_Material_Requisition(Id_Requisition, Id_Material_Neutral)
                                If qtde <> Vl_Total_Length Then Call Set_Message(Message_Quantity_Neutral(str_Table_Name))
                            End If
                        End If
                    End If
                Else
                    Call Set_Message(Message_Code_Relation_Material(str_Table_Name))
                End If
            Else
                Call Set_Message(Message_Not_Found_Material)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validação do código do material que está na requisição do almoxarifado
    ''' </summary>
    ''' <param name="Id_Requisition">Id da requisição</param>
    ''' <param name="Id_Material">Código do material</param>
    ''' <returns>True, possibilidade de ser inserido  como item da requisição</returns>
    Private Function IsValid_Material_Requisition(ByVal Id_Requisition As Double, ByVal Id_Material As Double) As Boolean
        ' Passes the field, the table and a WHERE condition built by string concatenation to the
        ' warehouse database helper. For requisition 15 and material 302 the condition is
        ' "`id_saida` = 15 AND `id_material` = 302".
        Return Mod_Hand.Valid_Registry_Table("`id_material`", "`saida_det`", "`id_saida` = " & Id_Requisition & " AND `id_material` = " & Id_Material, Clas_Main.Integracao.BD_Almox)
    End Function

    ''' <summary>
    ''' Validação do código do material que está na requisição do almoxarifado
    ''' </summary>
    ''' <param name="Id_Material">Código do material</param>
    ''' <param name="DataGridVIew_Owner">Data Grid com as informações da requisição informada</param>
    ''' <returns>True, possibilidade de ser inserido  como item da requisição</returns>
    Private Function IsValid_Material_Requisition(ByVal Id_Material As Double, ByRef DataGridVIew_Owner As DataGridView) As Boolean
        ' Starts False, so a grid that has rows but none with this material returns False.
        Dim valid As Boolean = False
        With DataGridVIew_Owner
            ' A grid without rows counts as valid here, whereas the public grid overload reports
            ' an empty grid before ever calling this.
            If .Rows.Count > 0 Then
                For Each row As DataGridViewRow In .Rows
                    ' The late-bound comparison between the cell's Object value and the Double
                    ' code stops at the first matching row. The grid must have a column named
                    ' "id_material"; looking up a column name that does not exist in the cell
                    ' collection throws.
                    If row.Cells("id_material").Value = Id_Material Then
                        valid = True
                        Exit For
                    End If
                Next
            Else
                valid = True
            End If
        End With
        Return valid
    End Function

    Public Function Get_Quantity_Material_Requisition(ByVal Id_Requisition As Double, ByVal Id_Material As Double) As Double
        ' Reads `quantidade_saida` with the same `id_saida`/`id_material` condition as the code
        ' check, so it targets the same requisition line, and converts the result with CDbl.
        Return CDbl(Mod_Hand.Get_Value_Field_Table("quantidade_saida", "`saida_det`", "`id_saida` = " & Id_Requisition & " AND `id_material` = " & Id_Material, 0, Clas_Main.Integracao.BD_Almox, False, False))
    End Function

    ''' <summary>
    ''' Verificação da quantidade do material informado na requisição do almoxarifado
    ''' </summary>
    ''' <param name="Id_Material">Código do material</param>
    ''' <param name="DataGridVIew_Owner">Data Grid com as informações da requisição informada</param>
    ''' <returns>Quantidade do material informado ou 0 (zero) caso não encontre</returns>
    Private Function Get_Quantity_Material_Requisition(ByVal Id_Material As Double, ByRef DataGridVIew_Owner As DataGridView) As Double
        ' Stays 0 when the grid is empty or the material is absent. A missing line therefore
        ' differs from any nonzero length.
        Dim value As Double = 0
        With DataGridVIew_Owner
            If .Rows.Count > 0 Then
                For Each row As DataGridViewRow In .Rows
                    ' Only the first row with this material is used, so quantities in later
                    ' duplicate rows are neither read nor summed. The grid must also have a
                    ' "quantidade_saida" column.
                    If row.Cells("id_material").Value = Id_Material Then
                        value = CDbl(row.Cells("quantidade_saida").Value)
                        Exit For
                    End If
                Next
            End If
        End With
        Return value
    End Function

    ''' <summary>
    ''' Define a mensagem de erro para ser apresentada no relatório de validação
    ''' </summary>
    ''' <param name="Message">Indica a mensagem que deverá ser apresentada</param>
    Private Sub Set_Message(ByVal Message As String)
        ' Messages accumulate and nothing in this module clears Message_Report. Starting from an
        ' empty report, two calls give " - A" and then " - A; - B", because the ";" is added only
        ' when the report already has text.
        Mod_Warehouse_Report.Message_Report &= IIf(Mod_Warehouse_Report.Message_Report.Trim.Length > 0, ";", "") & " - " & Message
    End Sub

    ''' <summary>
    ''' Define uma mensagem com o resultado da validação dos itens do almoxarifado na requisição
    ''' </summary>
    Public Property Message_Requisition As String
        Get
            ' Plain get/set over _str_message; it is independent of the report text that
            ' Set_Message builds.
            Return _str_message
        End Get
        Set(ByVal value As String)
            _str_message = value
        End Set
    End Property

    ''' <summary>
    ''' Local is the lowercased table label from the validation routines. With "ramal", the text
    ''' reads "... fios fase e neutro do ramal não existe na requisição."
    ''' </summary>
    Private ReadOnly Property Message_Code_Phase_Neutral(ByVal Local As String) As String
        Get
            Return "O Código do material para os fios fase e neutro do " & Local & " não existe na requisição."
        End Get
    End Property

    ''' <summary>
    ''' Used when only the phase code is set, or when both codes differ and the phase code was not
    ''' found.
    ''' </summary>
    Private ReadOnly Property Message_Code_Phase(ByVal Local As String) As String
        Get
            Return "O Código do material para fio fase do " & Local & " não existe na requisição."
        End Get
    End Property

    ''' <summary>
    ''' Counterpart of the phase message, used for a neutral code not found in the requisition.
    ''' </summary>
    Private ReadOnly Property Message_Code_Neutral(ByVal Local As String) As String
        Get
            Return "O Código do material para fio neutro do " & Local & " não existe na requisição."
        End Get
    End Property

    ''' <summary>
    ''' Added only after the shared phase/neutral code was found and its single quantity differs
    ''' from the conductor length.
    ''' </summary>
    Private ReadOnly Property Message_Quantity_Phase_Neutral(ByVal Local As String) As String
        Get
            Return "A Quantidade do material informado na requisição para os fios fase e neutro do " & Local & " está diferente do comprimento."
        End Get
    End Property

    ''' <summary>
    ''' Added when the phase material's requisition quantity differs from the total length,
    ''' including when both wires have different codes.
    ''' </summary>
    Private ReadOnly Property Message_Quantity_Phase(ByVal Local As String) As String
        Get
            Return "A Quantidade do material informado na requisição para fio fase do " & Local & " está diferente do comprimento."
        End Get
    End Property

    ''' <summary>
    ''' Added when the neutral material's requisition quantity differs from the total length.
    ''' </summary>
    Private ReadOnly Property Message_Quantity_Neutral(ByVal Local As String) As String
        Get
            Return "A Quantidade do material informado na requisição para fio neutro do " & Local & " está diferente do comprimento."
        End Get
    End Property

    ''' <summary>
    ''' Added when neither a phase nor a neutral material code is set on the record.
    ''' </summary>
    Private ReadOnly Property Message_Code_Relation_Material(ByVal Local As String) As String
        Get
            Return "Não existe relacionamento do " & Local & " com o código do material no almoxarifado."
        End Get
    End Property

    ''' <summary>
    ''' Takes no table label, because it is used when the requisition itself is absent: an empty
    ''' grid or a requisition id that is not positive.
    ''' </summary>
    Private ReadOnly Property Message_Not_Found_Material As String
        Get
            Return "Não foi informado a requisição do almoxarifado."
        End Get
    End Property

End Module
