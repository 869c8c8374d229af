' Keeps an in-memory cache of the current user's saved column positions for grids and writes those
' positions to the `cnf_user_display_index` table. Init_Cnf_User_Display_Index must run first: it
' fills Table_Cnf_User_Display_Index from the database, and every lookup and update function reads
' or edits that list. Records are matched by form name, grid name, user id and either the column
' index (Cl_User) or the display position (Dp_User). The two save routines write inside a
' transaction and then bring the matching cached records up to date, so later lookups see the new
' positions without another query.
Imports System.Windows.Forms
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Mod_Head

Public Module Mod_Cnf_User_Display_Index
    ''' <summary>
    ''' Replaced as a whole by Init_Cnf_User_Display_Index. It is Nothing when the query returns no
    ''' rows or throws, and every reader checks for Nothing before searching it.
    ''' </summary>
    Public Table_Cnf_User_Display_Index As New List(Of Clas_Cnf_User_Display_Index)

    '*************************************************************
    'Inicializa o processo para abertuda do formulario
    '************************************************************
    Sub Init_Cnf_User_Display_Index()
        '----> inicializa arquivo
        Table_Cnf_User_Display_Index = Load_Cnf_User_Display_Index()
    End Sub

    '*************************************************************
    'Carregar as variaveis de tabelas
    '************************************************************
    Function Load_Cnf_User_Display_Index() As IEnumerable(Of Clas_Cnf_User_Display_Index)
        ' These variables are reused for every row, and each one is overwritten before the record
        ' is built, so no value carries over from the previous row.
        Dim Id As Double = 0 : Dim Id_User As Double = 0
        Dim Ds_User As String = "" : Dim Fr_Name As String = String.Empty
        Dim Ob_Name As String = String.Empty : Dim Cl_User As Integer = 0
        Dim Dp_User As Integer = 0 'Declara as variaveis da tabela nativa

        ' Only the current user's rows are loaded. The lookups also filter on Usuario.Id, so rows
        ' cached for another user are never matched.
        Dim Ssql As String = "SELECT * FROM " & Clas_MySQL.MySql_Schema_Name _
                             & ".`cnf_user_display_index` WHERE `id_user` = " _
                             & Usuario.Id 'Cria sql para consultar dados
        Dim Rst_My As New ADODB.Recordset
        Dim My_Table As New List(Of Clas_Cnf_User_Display_Index)
        Try
            ' If the query fails or the recordset is not open, the empty list created above is
            ' returned rather than Nothing. Callers get the same default values either way.
            If Clas_MySQL.Query_Consult(Ssql, Rst_My, True, True) Then 'Realiza a consulta no banco de dados
                With Rst_My
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then 'Se acessou a tabela
                        If .RecordCount > 0 Then 'Se existem registros
                            Do Until .EOF 'varre todos os registros
                                'Carrega todas as colunas para as variaveis
                                Id = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                ' A null column becomes 0 or an empty string. An Id of 0 is the
                                ' same value Save_Cnf_User_Display_Index takes to mean the record
                                ' is not yet stored.
                                Id_User = IIf(IsDBNull(.Fields("id_user").Value), 0, .Fields("id_user").Value)
                                Ds_User = IIf(IsDBNull(.Fields("ds_user").Value), "", .Fields("ds_user").Value)
                                Fr_Name = IIf(IsDBNull(.Fields("fr_name").Value), "", .Fields("fr_name").Value)
                                Ob_Name = IIf(IsDBNull(.Fields("ob_name").Value), "", .Fields("ob_name").Value)
                                Cl_User = IIf(IsDBNull(.Fields("cl_user").Value), 0, .Fields("cl_user").Value)
                                Dp_User = IIf(IsDBNull(.Fields("dp_user").Value), 0, .Fields("dp_user").Value)

                                'Carrega registro
                                Fr_Name = Clas_Main.Crypt(Fr_Name)
                                ' The cache holds names as Crypt returns them from the stored
                                ' text. Every comparison against Fr_Name and Ob_Name in the cache
                                ' must use names in that same form.
                                Ob_Name = Clas_Main.Crypt(Ob_Name)
                                ' Every row becomes one record, duplicates included. The lookups
                                ' below keep the last match, so for duplicate rows the one read
                                ' last wins.
                                My_Table.Add(New Clas_Cnf_User_Display_Index(Id, Id_User, Ds_User, Fr_Name, Ob_Name, Cl_User, Dp_User))
                                .MoveNext() 'ler o proximo registro
                            Loop 'Termina a leitura sequencial dos dados
                        Else
                            'Tabela vazia
                            My_Table = Nothing
                        End If
                        ' The recordset is closed only on the path where it was found open.
                        .Close() 'Fecha o arquivo
                    End If
                End With
            End If
            ' An empty result becomes Nothing, so after Init the cache is either Nothing or holds
            ' at least one record.
            Return My_Table
        Catch ex As Exception
            Return Nothing
        Finally
            ' Releases the recordset reference whether the load succeeded or threw.
            Rst_My = Nothing
        End Try
    End Function

    '*************************************************************
    'Carrega os atributos do arquivo
    '************************************************************
    Function Get_Cnf_User_Display_Index_Id(ByVal Fr_Name As String, ByVal Ob_Name As String, ByVal Cl_User As Integer) As Double
        ' Stays 0 when the cache is Nothing or nothing matches. The insert-or-update choice in
        ' Save_Cnf_User_Display_Index relies on that 0.
        Dim Id As Double = 0 'Declara as variaveis da tabela nativa
        If Not Table_Cnf_User_Display_Index Is Nothing Then
            Dim Temp = Table_Cnf_User_Display_Index.FindAll(Function(p) p.Fr_Name = Fr_Name AndAlso p.Ob_Name = Ob_Name AndAlso p.Id_User = Usuario.Id AndAlso p.Cl_User = Cl_User)
            ' When several records match, the last one wins. For example, matches with Ids 7 and 9
            ' return 9.
            For Each Reg In Temp
                Id = Reg.Id
            Next
        End If
        Return Id
    End Function

    '*************************************************************
    'Carrega os atributos do arquivo
    '************************************************************
    Function Get_Cnf_User_Display_Index_DI(ByVal Fr_Name As String, ByVal Ob_Name As String, ByVal Cl_User As Integer) As Double
        ' Gives the saved display position of a column index. The Integer result is widened to the
        ' declared Double, and 0 means no match.
        Dim Dp_User As Integer = 0 'Declara as variaveis da tabela nativa
        If Not Table_Cnf_User_Display_Index Is Nothing Then
            Dim Temp = Table_Cnf_User_Display_Index.FindAll(Function(p) p.Fr_Name = Fr_Name AndAlso p.Ob_Name = Ob_Name AndAlso p.Id_User = Usuario.Id AndAlso p.Cl_User = Cl_User)
            For Each Reg In Temp
                Dp_User = Reg.Dp_User
            Next
        End If
        Return Dp_User
    End Function

    '*************************************************************
    'Carrega os atributos do arquivo
    '************************************************************
    Function Get_Cnf_User_Display_Index_CI(ByVal Fr_Name As String, ByVal Ob_Name As String, ByVal Dp_User As Integer) As Double
        ' Reverse lookup: gives the column index saved at a display position, or 0 when no record
        ' matches.
        Dim Cl_User As Integer = 0 'Declara as variaveis da tabela nativa
        If Not Table_Cnf_User_Display_Index Is Nothing Then
            Dim Temp = Table_Cnf_User_Display_Index.FindAll(Function(p) p.Fr_Name = Fr_Name AndAlso p.Ob_Name = Ob_Name AndAlso p.Id_User = Usuario.Id AndAlso p.Dp_User = Dp_User)
            For Each Reg In Temp
                Cl_User = Reg.Cl_User
            Next
        End If
        Return Cl_User
    End Function

    '*************************************************************
    'Carrega os atributos do arquivo
    '************************************************************
    Function Get_Cnf_User_Display_Index_CI_DI(ByVal Fr_Name As String, ByVal Ob_Name As String) As Integer(,)
        ' The column indexes and positions are first joined into comma-separated strings, then
        ' split back into parallel arrays to fill an N x 2 array.
        Dim Valor_Cl_User As String = String.Empty 'Declara as variaveis da tabela nativa
        Dim Valor_Dp_User As String = String.Empty
        Dim Vetor_Cl_User() As String = Nothing
        Dim Vetor_Dp_User() As String = Nothing
        Dim Vetor_DI_Cl(,) As Integer = Nothing
        Dim Temp0 As List(Of Clas_Cnf_User_Display_Index)
        If Not Table_Cnf_User_Display_Index Is Nothing Then
            Temp0 = Table_Cnf_User_Display_Index.FindAll(Function(p) p.Fr_Name = Fr_Name AndAlso p.Ob_Name = Ob_Name AndAlso p.Id_User = Usuario.Id)
            ' With no match the function returns Nothing rather than an empty array, so callers
            ' must test for Nothing.
            If Not Temp0 Is Nothing Then
                If Temp0.Count > 0 Then
                    For Each reg In Temp0
                        ' A comma goes before every value but the first. A leading 0 still counts
                        ' as text, so records (0,2) and (1,0) give "0,1" and "2,0".
                        Valor_Cl_User = Valor_Cl_User & IIf(Valor_Cl_User.Trim.Length > 0, ",", "") & reg.Cl_User
                        Valor_Dp_User = Valor_Dp_User & IIf(Valor_Dp_User.Trim.Length > 0, ",", "") & reg.Dp_User
                    Next
                    ' The upper bound of the split is the record count minus one. The two records
                    ' above give a (1,1) array: rows 0 and 1, with column 0 for the index and
                    ' column 1 for the position.
                    ReDim Vetor_DI_Cl(Split(Valor_Cl_User, ",").GetUpperBound(0), 1)
                    Vetor_Cl_User = Split(Valor_Cl_User, ",")
                    Vetor_Dp_User = Split(Valor_Dp_User, ",")
                    ' Each split string is converted back to Integer on assignment. For the
                    ' example this yields (0,0)=0, (0,1)=2, (1,0)=1, (1,1)=0.
                    For c = Vetor_Cl_User.GetLowerBound(0) To Vetor_Cl_User.GetUpperBound(0)
                        Vetor_DI_Cl(c, 0) = Vetor_Cl_User(c)
                        Vetor_DI_Cl(c, 1) = Vetor_Dp_User(c)
                    Next
                End If
            End If
        End If
        Return Vetor_DI_Cl
    End Function

    '*************************************************************
    'insere os atributos carregados do arquivo
    '************************************************************
    Sub Upd_Cnf_User_Display_Index_DP(ByVal Id As Double, ByVal Fr_Name As String, ByVal Ob_Name As String, ByVal Cl_User As Integer, ByVal Dp_user As Integer)
        Dim Item As Integer = 0
        If Not Table_Cnf_User_Display_Index Is Nothing Then
            ' The record Id is also matched, so only one specific cached record is changed.
            ' FindIndex returns -1 when nothing matches, and the list is then left untouched.
            Item = Table_Cnf_User_Display_Index.FindIndex(Function(p) p.Id = Id AndAlso p.Fr_Name = Fr_Name AndAlso p.Ob_Name = Ob_Name AndAlso p.Id_User = Usuario.Id AndAlso p.Cl_User = Cl_User)
            If Item >= 0 Then Table_Cnf_User_Display_Index(Item).Dp_User = Dp_user
        End If
    End Sub

    '*************************************************************
    'Carrega os atributos do arquivo
    '************************************************************
    Function Upd_Cnf_User_Display_Index_DP(ByVal Fr_Name As String, ByVal Ob_Name As String, ByVal Cl_User As Integer, ByVal Dp_user As Integer) As Boolean
        ' Unlike the Sub overload, this matches without the Id and reports through its result
        ' whether a cached record was found and updated.
        Dim Item As Integer = 0
        Dim Ret As Boolean = False
        If Not Table_Cnf_User_Display_Index Is Nothing Then
            Item = Table_Cnf_User_Display_Index.FindIndex(Function(p) p.Fr_Name = Fr_Name AndAlso p.Ob_Name = Ob_Name AndAlso p.Id_User = Usuario.Id AndAlso p.Cl_User = Cl_User)
            If Item >= 0 Then
                Table_Cnf_User_Display_Index(Item).Dp_User = Dp_user
                Ret = True
            End If
        End If
        Return Ret
    End Function

    '*************************************************************
    'Adiciona registro
    '************************************************************
    Sub Add_Cnf_User_Display_Index()

    End Sub


    '*************************************************************
    'Adiciona registro
    '************************************************************
    Sub Save_Cnf_User_Display_Index_All_Columns(ByRef DataGridView_Owner As DataGridView)
        Dim Ssql As String = String.Empty
        Dim Valor As String = String.Empty
        ' This reads Parent before the Try, so a grid without a parent throws to the caller before
        ' any transaction starts.
        Dim Fr_Name = Crypt(DataGridView_Owner.Parent.Name)
        Dim Ob_Name = Crypt(DataGridView_Owner.Name)
        Dim Col_Add = False

        Try
            ' Walks up to four container levels to find the owning form. For example, Panel,
            ' TabPage, TabControl, Form matches on the fourth test. If no level is a Form, the
            ' direct parent's name is kept.
            If TypeOf DataGridView_Owner.Parent Is Form Then
                Fr_Name = Crypt(DataGridView_Owner.Parent.Name)
            ElseIf TypeOf DataGridView_Owner.Parent.Parent Is Form Then
                Fr_Name = Crypt(DataGridView_Owner.Parent.Parent.Name)
            ElseIf TypeOf DataGridView_Owner.Parent.Parent.Parent Is Form Then
                Fr_Name = Crypt(DataGridView_Owner.Parent.Parent.Parent.Name)
            ElseIf TypeOf DataGridView_Owner.Parent.Parent.Parent.Parent Is Form Then
                Fr_Name = Crypt(DataGridView_Owner.Parent.Parent.Parent.Parent.Name)
            End If

            'inicia transacao
            Adodb_Connection.Execute("START TRANSACTION")

            'Exclui todos anteriormente cadastrado
            Valor = "DELETE FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_user_display_index` WHERE `id_user` = " _
                            & Usuario.Id & " AND `fr_name` = '" & Set_String_MySql(Fr_Name, False) & "' AND `ob_name` = '" _
                            & Set_String_MySql(Ob_Name, False) & "';"
            ' The DELETE and the INSERT below run in one transaction, so the grid's rows are
            ' replaced as a whole, or the rollback keeps the old ones.
            Adodb_Connection.Execute(Valor)

            'monta cadastro da coluna
            Ssql = Usuario.Id & "," & Set_String_MySql_Id(1, Usuario.Name, False) & ",'" & Set_String_MySql(Fr_Name, True) & "','" & Set_String_MySql(Ob_Name, True) & "',"

            ' Valor is reused here to collect one value tuple per column, separated by commas and
            ' newlines.
            Valor = ""
            ' Each tuple stores the column's Index as cl_user and its DisplayIndex as dp_user. The
            ' extra values from Set_User_Table_Name must line up with the extra column names from
            ' Get_User_Column_Name. In the same loop, the cache is updated with the names passed
            ' through Crypt a second time, as Load does. Only columns already in the cache are
            ' updated, and new columns are not added to it.
            For Each Col As DataGridViewColumn In DataGridView_Owner.Columns
                Valor = Valor & (IIf(Valor.Trim.Length > 0, "," & vbNewLine, "") _
                & "(" & Ssql _
                & Col.Index & "," _
                & Col.DisplayIndex & ", 1" & Set_User_Table_Name(User_Table_Insert, "") & ")")

                'Busca coluna cadastrada e salva o novo valor do cadastro da coluna
                Col_Add = Upd_Cnf_User_Display_Index_DP(Crypt(Fr_Name), Crypt(Ob_Name), Col.Index, Col.DisplayIndex)
            Next

            'cria linha de inclusao de cada coluna
            Valor = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_user_display_index` " & vbNewLine _
                & "(`id_user`, `ds_user`, `fr_name`, `ob_name`, `cl_user`, `dp_user`, `ativo`" & Get_User_Column_Name() & ") VALUES " & vbNewLine & Valor
            ' With a grid that has no columns, the VALUES list is empty, the statement fails and
            ' the catch rolls back, so the earlier DELETE is undone.
            Adodb_Connection.Execute(Valor)

            'COMMIT;
            Adodb_Connection.Execute("COMMIT")
        Catch ex As Exception
            'Roolback
            Adodb_Connection.Execute("ROLLBACK")
        End Try

    End Sub


    '*************************************************************
    'Adiciona registro
    '************************************************************
    Sub Save_Cnf_User_Display_Index(ByVal Fr_Name As String, ByVal Ob_Name As String, ByVal Cl_User As Integer, ByVal Dp_user As Integer)
        Dim Ssql As String = String.Empty
        Dim Id As Double = 0

        ' These converted names go into the SQL, while the cache lookup below uses the names as
        ' passed in, matching the form the cache holds after Load.
        Dim Fr_Name_Crypt As String = Crypt(Fr_Name)
        Dim Ob_Name_Crypt As String = Crypt(Ob_Name)

        Try
            Id = Get_Cnf_User_Display_Index_Id(Fr_Name, Ob_Name, Cl_User)

            'inicia transacao
            Adodb_Connection.Execute("START TRANSACTION")
            ' MySQL's INSERT ... SET form lets one SET list serve both branches. Only the verb and
            ' the WHERE clause depend on whether a cached Id was found.
            Ssql = (IIf(Id > 0, "UPDATE ", "INSERT INTO ") & "`" & Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_user_display_index` SET " _
                & "  `id_user` = " & Usuario.Id _
                & ", `ds_user` = " & Set_String_MySql_Id(1, Usuario.Name, False) _
                & ", `fr_name` = '" & Set_String_MySql(Fr_Name_Crypt, True) & "'" _
                & ", `ob_name` = '" & Set_String_MySql(Ob_Name_Crypt, True) & "'" _
                & ", `cl_user` = " & Cl_User _
                & ", `dp_user` = " & Dp_user _
                & ", `ativo` = 1" _
                )
            ' Besides the Id, the WHERE clause also requires the current user and the same names,
            ' so a cached Id can only update that user's row for this grid.
            If Id > 0 Then Ssql = Ssql & " WHERE `id` = " & Id & " AND `id_user` = " & Usuario.Id & " AND `fr_name` = '" & Set_String_MySql(Fr_Name_Crypt, False) & "' AND `ob_name` = '" & Set_String_MySql(Ob_Name_Crypt, False) & "'"
            Adodb_Connection.Execute(Ssql)
            Adodb_Connection.Execute("COMMIT")

            ' The cache is updated only after COMMIT succeeds, so a failed save leaves the cached
            ' position unchanged. An inserted row is read into it with its new id, so that the
            ' next save of the column updates that row instead of inserting another.
            Upd_Cnf_User_Display_Index_DP(Id, Fr_Name, Ob_Name, Cl_User, Dp_user)
            If Id = 0 Then Init_Cnf_User_Display_Index()
        Catch ex As Exception
            ' Any failure in the lookup, the statement or the commit ends here, and the cache is
            ' left as it was, because its update comes after COMMIT.
            Adodb_Connection.Execute("ROLLBACK")
        End Try

    End Sub
End Module
