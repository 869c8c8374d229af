Imports Falcon_Sup

''' <summary>
''' In-memory copies of catalog metadata, one list per database, filled by the Init_Thread_* subs
''' and searched linearly by the lookups. A failed load leaves a list as Nothing. Every lookup
''' checks for Nothing and returns its empty default ("", 0, False or an array holding "").
''' </summary>
Public Module Mod_Structure_Table

    ''' <summary>
    ''' Tabela de metadados de estrutura de todas as tabelas
    ''' </summary>
    Public Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

    ''' <summary>
    ''' Tabela de metadados de comentários de estrutura de todas as tabelas
    ''' </summary>
    Public Table_Comment As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

    ''' <summary>
    ''' Tabela de metadados de referências de todas as tabelas
    ''' </summary>
    Public Table_Referenced As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

    ''' <summary>
    ''' Tabela de metadados de estrutura CEP
    ''' </summary>
    Public Table_Cep_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

    ''' <summary>
    ''' Tabela de metadados de estrutura VIDA
    ''' </summary>
    Public Table_Life_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

    ''' <summary>
    ''' Tabela de metadados de estrutura MEDIÇÃO
    ''' </summary>
    Public Table_Meterage_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

    ''' <summary>
    ''' Tabela de metadados de estrutura ALMOX
    ''' </summary>
    Public Table_Warehouse_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

    ''' <summary>
    ''' Tabela de metadados de estrutura Comercial
    ''' </summary>
    Public Table_Commercial_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

    ''' <summary>
    ''' Inicializa tabela já usádo no Falcon_Spatial
    ''' </summary>
    Public Sub Init_Thread_Table_Structure()

        'Construtor de classes
        Table_Structure = Load_Structure_Table()

    End Sub

    ''' <summary>
    ''' Inicializa tabela de comentários das tabelas    
    ''' </summary>
    Public Sub Init_Thread_Table_Comment()

        'Construtor de classes
        Table_Comment = Load_Table_Comment()

    End Sub

    ''' <summary>
    ''' Inicializa tabela de referências das tabelas    
    ''' </summary>
    Public Sub Init_Thread_Table_Referenced()

        'Construtor de classes
        Table_Referenced = Load_Referenced_Tables()

    End Sub

    ''' <summary>
    ''' Inicializa tabela de estrutura do CEP        
    ''' </summary>
    Public Sub Init_Thread_Cep_Structure()

        'Construtor de classes
        Table_Cep_Structure = Load_Structure_Table(Clas_Main.Integracao.BD_Cep_Nss)

    End Sub

    ''' <summary>
    ''' Inicializa tabela de estrutura do Vida
    ''' </summary>
    Public Sub Init_Thread_Life_Strucuture()

        'Construtor de classes
        Table_Life_Structure = Load_Structure_Table(Clas_Main.Integracao.BD_Vida)

    End Sub

    ''' <summary>
    ''' Inicializa tabela de estrutura da Medição
    ''' </summary>
    Public Sub Init_Thread_Meterage_Structure()

        'Construtor de classes
        Table_Meterage_Structure = Load_Structure_Table(Clas_Main.Integracao.BD_Medicao)

    End Sub

    ''' <summary>
    ''' Inicializa tabela de estrutura do Almoxarifado
    ''' </summary>
    Public Sub Init_Thread_Warehouse_Structure()

        'Construtor de classes
        Table_Warehouse_Structure = Load_Structure_Table(Clas_Main.Integracao.BD_Almox)

    End Sub

    ''' <summary>
    ''' Inicializa tabela de estrutura do Comercial
    ''' </summary>
    Public Sub Init_Thread_Commercial_Structure()

        'Construtor de classes
        Table_Commercial_Structure = Load_Structure_Table(Clas_Main.Integracao.BD_LinkCenter, "TABLE_NAME IN('os')")

    End Sub

    ''' <summary>
    ''' Carregar tabela com os comentários das tabelas
    ''' </summary>
    Private Function Load_Table_Comment(Optional ByVal Schema_Name As String = "") As IEnumerable(Of Clas_Structure_Table)

        Dim Str_Table_Name As String = ""
        Dim Str_Table_Comment As String = ""
        Dim Str_Sql As String = ""
        Dim Rst_Schema As New ADODB.Recordset
        Dim List_Table_Comment As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        ' An empty or blank schema falls back to the default connection schema. The same rule
        ' applies in every routine below.
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        ' Same failure rule as the structure load: an exception gives Nothing, a failed query
        ' gives an empty list.
        Try

            ' Backticks are removed and single quotes are doubled so the schema name stays inside
            ' one quoted literal; O'x becomes 'O''x'. Only base tables are read, so views never
            ' get a comment entry.
            Str_Sql &= "SELECT TABLE_NAME, TABLE_COMMENT " &
                "  FROM " & Clas_MySQL.MySql_Information_Schema & "." & Clas_MySQL.MySql_Schema_Tables &
                " WHERE TABLE_SCHEMA = '" & Schema_Name.Replace("`", "").Replace("'", "''") & "' " & _
                "   AND TABLE_TYPE = '" & "BASE TABLE" & "' "

            'Executar com sucesso
            If Clas_MySQL.Query_Consult(Str_Sql, Rst_Schema, True, True) Then

                ' State 1 is adStateOpen. Close is called only on an open recordset.
                With Rst_Schema
                    'Verificar Statos
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        'Verificar se retornou linhas
                        If .RecordCount > 0 Then
                            'Percorer todos os registro
                            Do Until .EOF
                                ' NULL catalog values become "" so the list never holds DBNull.
                                Str_Table_Name = IIf(IsDBNull(.Fields("TABLE_NAME").Value), "", .Fields("TABLE_NAME").Value)
                                Str_Table_Comment = IIf(IsDBNull(.Fields("TABLE_COMMENT").Value), "", .Fields("TABLE_COMMENT").Value)

                                List_Table_Comment.Add(New Clas_Structure_Table(Str_Table_Name, Str_Table_Comment, Schema_Name))

                                'Proximo
                                .MoveNext()
                            Loop
                        End If
                        'Fechar
                        .Close()
                    End If
                End With

            End If

            'Atualizar
            Load_Table_Comment = List_Table_Comment

        Catch ex As Exception
            'Atualizar
            Load_Table_Comment = Nothing
        Finally
            'Limpar memória        
            Rst_Schema = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Carregar tabela de metadados de estrutura
    ''' </summary>
    Private Function Load_Structure_Table(Optional ByVal Schema_Name As String = "", Optional ByVal Criterion As String = "") As IEnumerable(Of Clas_Structure_Table)

        Dim Str_Table_Name As String = String.Empty
        Dim Str_Column_Name As String = String.Empty
        Dim Int_Ordinal_Position As Integer = 0
        Dim Str_Data_Type As String = String.Empty
        Dim Str_Character_Length As String = String.Empty
        Dim Int_Numeric_Precision As Integer = 0
        Dim Int_Numeric_Scale As Integer = 0
        Dim Str_Column_Comment As String = String.Empty
        Dim Str_Sql As String = String.Empty
        Dim Rst_Schema As New ADODB.Recordset
        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        ' Any exception makes the function return Nothing; the Init sub then stores Nothing. A
        ' query that merely fails to run returns an empty list instead.
        Try

            ' Criterion is appended as given after " AND ", so it must be a complete condition on
            ' INFORMATION_SCHEMA.COLUMNS columns, for example "TABLE_NAME IN('os')". The ORDER BY
            ' puts each table's rows in column order, and the column lists built later come out in
            ' that order.
            Str_Sql &= "SELECT TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, COLUMN_COMMENT " &
                       "  FROM " & Clas_MySQL.MySql_Information_Schema & "." & Clas_MySQL.MySql_Schema_Columns &
                       " WHERE TABLE_SCHEMA = '" & Schema_Name.Replace("`", "").Replace("'", "''") & "' " & _
                       IIf(Criterion.Trim.Length > 0, " AND " & Criterion, "") & _
                       " ORDER BY TABLE_NAME ASC, ORDINAL_POSITION ASC"

            'Executar com sucesso
            If Clas_MySQL.Query_Consult(Str_Sql, Rst_Schema, True, True) Then

                With Rst_Schema
                    'Verificar Statos
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        'Verificar se retornou linhas
                        If .RecordCount > 0 Then
                            'Percorer todos os registro
                            Do Until .EOF
                                Str_Table_Name = IIf(IsDBNull(.Fields("TABLE_NAME").Value), "", .Fields("TABLE_NAME").Value)
                                Str_Column_Name = IIf(IsDBNull(.Fields("COLUMN_NAME").Value), "", .Fields("COLUMN_NAME").Value)
                                ' NULL numbers become 0. Catalog positions start at 1, so 0 means
                                ' unknown.
                                Int_Ordinal_Position = IIf(IsDBNull(.Fields("ORDINAL_POSITION").Value), 0, .Fields("ORDINAL_POSITION").Value)
                                Str_Data_Type = IIf(IsDBNull(.Fields("DATA_TYPE").Value), "", .Fields("DATA_TYPE").Value)
                                ' The length is kept as text. Non-character columns have NULL here
                                ' and get "".
                                Str_Character_Length = IIf(IsDBNull(.Fields("CHARACTER_MAXIMUM_LENGTH").Value), "", .Fields("CHARACTER_MAXIMUM_LENGTH").Value)
                                Int_Numeric_Precision = IIf(IsDBNull(.Fields("NUMERIC_PRECISION").Value), 0, .Fields("NUMERIC_PRECISION").Value)
                                Int_Numeric_Scale = IIf(IsDBNull(.Fields("NUMERIC_SCALE").Value), 0, .Fields("NUMERIC_SCALE").Value)
                                Str_Column_Comment = IIf(IsDBNull(.Fields("COLUMN_COMMENT").Value), "", .Fields("COLUMN_COMMENT").Value)

                                List_Table_Structure.Add(New Clas_Structure_Table(Str_Table_Name,
                                                                                  Str_Column_Name,
                                                                                  Int_Ordinal_Position,
                                                                                  Str_Data_Type,
                                                                                  Str_Character_Length,
                                                                                  Int_Numeric_Precision,
                                                                                  Int_Numeric_Scale,
                                                                                  Str_Column_Comment,
                                                                                  Schema_Name))

                                'Proximo
                                .MoveNext()
                            Loop
                        End If
                        'Fechar
                        .Close()
                    End If
                End With

            End If

            'Atualizar
            Load_Structure_Table = List_Table_Structure

        Catch ex As Exception
            'Atualizar
            Load_Structure_Table = Nothing
        Finally
            'Limpar memória        
            Rst_Schema = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Carregar tabela com chaves referências
    ''' </summary>
    Private Function Load_Referenced_Tables(Optional ByVal Schema_Name As String = "",
                                            Optional ByVal Referenced_Schema_Name As String = "") As IEnumerable(Of Clas_Structure_Table)

        Dim Str_Constraint_Name As String = String.Empty
        Dim Str_Table_Name As String = String.Empty
        Dim Str_Column_Name As String = String.Empty
        Dim Str_Referenced_Table_Name As String = String.Empty
        Dim Str_Referenced_Column_Name As String = String.Empty
        Dim Str_Update_Rule As String = String.Empty
        Dim Str_Delete_Rule As String = String.Empty
        Dim Str_Sql As String = ""
        Dim Rst_Schema As New ADODB.Recordset
        Dim List_Referenced_Table As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        ' The referenced schema defaults separately, so both sides use the default schema unless
        ' given.
        If Referenced_Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Referenced_Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        ' Same failure rule: an exception gives Nothing, a failed query gives an empty list.
        Try

            ' The WHERE filter on REFERENCED_TABLE_SCHEMA drops key rows with no reference, such
            ' as primary keys, so only foreign key columns are kept. The LEFT JOIN keeps a foreign
            ' key even when no rule row matches; UPDATE_RULE and DELETE_RULE then come back NULL
            ' and are stored as "".
            Str_Sql = "SELECT   `T1`.`CONSTRAINT_NAME`, `T1`.`TABLE_SCHEMA`, `T1`.`TABLE_NAME`, `T1`.`COLUMN_NAME`, `T1`.`REFERENCED_TABLE_SCHEMA`, `T1`.`REFERENCED_TABLE_NAME`, `T1`.`REFERENCED_COLUMN_NAME`, `T2`.`UPDATE_RULE`, `T2`.`DELETE_RULE` " &
                      "FROM " & Clas_MySQL.MySql_Information_Schema & ".KEY_COLUMN_USAGE `T1` " &
                      "LEFT JOIN " & Clas_MySQL.MySql_Information_Schema & ".REFERENTIAL_CONSTRAINTS `T2` " &
                      "ON(`T2`.`CONSTRAINT_SCHEMA` = `T1`.`CONSTRAINT_SCHEMA` AND `T2`.`UNIQUE_CONSTRAINT_SCHEMA` = `T1`.`REFERENCED_TABLE_SCHEMA` AND `T2`.`TABLE_NAME` = `T1`.`TABLE_NAME` AND `T2`.`REFERENCED_TABLE_NAME` = `T1`.`REFERENCED_TABLE_NAME` AND `T2`.`CONSTRAINT_NAME` = `T1`.`CONSTRAINT_NAME`) " &
                      "WHERE TABLE_SCHEMA = '" & Schema_Name.Replace("`", "").Replace("'", "''") & "'" & _
                      "   AND REFERENCED_TABLE_SCHEMA = '" & Referenced_Schema_Name.Replace("`", "").Replace("'", "''") & "'"

            'Executar com sucesso
            If Clas_MySQL.Query_Consult(Str_Sql, Rst_Schema, True, True) Then
                'Percorrer o Resultado
                With Rst_Schema
                    'Verificar Statos
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        'Verificar se retornou linhas
                        If .RecordCount > 0 Then
                            'Percorer todos os registro
                            Do Until .EOF
                                ' The schemas stored in the row are the parameters, not catalog
                                ' columns. They equal the row's values because the WHERE filters
                                ' on them.
                                Str_Constraint_Name = IIf(IsDBNull(.Fields("CONSTRAINT_NAME").Value), "", .Fields("CONSTRAINT_NAME").Value)
                                Str_Table_Name = IIf(IsDBNull(.Fields("TABLE_NAME").Value), "", .Fields("TABLE_NAME").Value)
                                Str_Column_Name = IIf(IsDBNull(.Fields("COLUMN_NAME").Value), "", .Fields("COLUMN_NAME").Value)
                                Str_Referenced_Table_Name = IIf(IsDBNull(.Fields("REFERENCED_TABLE_NAME").Value), "", .Fields("REFERENCED_TABLE_NAME").Value)
                                Str_Referenced_Column_Name = IIf(IsDBNull(.Fields("REFERENCED_COLUMN_NAME").Value), "", .Fields("REFERENCED_COLUMN_NAME").Value)
                                Str_Update_Rule = IIf(IsDBNull(.Fields("UPDATE_RULE").Value), "", .Fields("UPDATE_RULE").Value)
                                Str_Delete_Rule = IIf(IsDBNull(.Fields("DELETE_RULE").Value), "", .Fields("DELETE_RULE").Value)

                                ' The last argument is the block flag: it is False only when
                                ' DELETE_RULE is exactly "CASCADE". A row with no matching
                                ' REFERENTIAL_CONSTRAINTS row gets an empty rule and so counts as
                                ' blocking.
                                List_Referenced_Table.Add(New Clas_Structure_Table(Str_Constraint_Name,
                                                                                   Schema_Name,
                                                                                   Str_Table_Name,
                                                                                   Str_Column_Name,
                                                                                   Referenced_Schema_Name,
                                                                                   Str_Referenced_Table_Name,
                                                                                   Str_Referenced_Column_Name,
                                                                                   Str_Update_Rule,
                                                                                   Str_Delete_Rule,
                                                                                   IIf(Str_Delete_Rule = "CASCADE", False, True)))
                                'Proximo
                                .MoveNext()
                            Loop
                        End If
                        'Fechar
                        .Close()
                    End If
                End With
            End If

            'Atualizar
            Load_Referenced_Tables = List_Referenced_Table

        Catch ex As Exception
            'Atualizar
            Load_Referenced_Tables = Nothing
        Finally
            'Limpar memória        
            Rst_Schema = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Função que retorna o número da Posição Original na estrutura de tabelas
    ''' </summary>
    Public Sub Get_Structure_Table(ByVal Table_Name As String,
                                   ByVal Column_Name As String,
                                   ByRef Ordinal_Position As Integer,
                                   ByRef Data_Type As String,
                                   ByRef Character_Length As String,
                                   ByRef Numeric_Precision As Integer,
                                   ByRef Numeric_Scale As Integer,
                                   Optional ByRef Column_Comment As String = "",
                                   Optional ByVal Schema_Name As String = "")

        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Table_Name.Trim.ToLower.Contains("cep_") OrElse Schema_Name = Clas_Main.Integracao.BD_Cep_Nss Then
            'Ajustar lista para cep
            List_Table_Structure = Table_Cep_Structure

            'Atribuir nome esquema
            Schema_Name = Clas_Main.Integracao.BD_Cep_Nss
        Else
            'Aplicar a tabela global
            List_Table_Structure = Table_Structure
        End If

        'Verificar se possui dados
        If List_Table_Structure IsNot Nothing Then

            ' Backticks are stripped on both sides, so `tbl` and tbl match. "cep_" is removed from
            ' the requested name before comparing, so "cep_x" finds the row stored as "x". Table
            ' and column are unique within a schema, so at most one row should match. When nothing
            ' matches, the ByRef outputs keep whatever the caller passed in.
            For Each row_data In List_Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                          p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", "") And
                                                                          p.Istr_Column_Name.Replace("`", "") = Column_Name.Replace("`", ""))

                'Atribui
                Ordinal_Position = row_data.Iint_Ordinal_Position
                ' Each output is overwritten per match; with unique names this is the single
                ' matching row.
                Data_Type = row_data.Istr_Data_Type
                Character_Length = row_data.Istr_Character_Length
                Numeric_Precision = row_data.Iint_Numeric_Precision
                Numeric_Scale = row_data.Iint_Numeric_Scale
                Column_Comment = row_data.Istr_Column_Comment
            Next
        End If

    End Sub

    ''' <summary>
    ''' Função que retorna uma string com o nome de todas as colunas
    ''' </summary>
    ''' <param name="Table_Name">Nome da tabela para retornar os campos</param>
    ''' <param name="Schema_Name">Nome do banco a qual a tabela pertence</param>
    Public Function Get_Columns_Name_Decimal(ByVal Table_Name As String, Optional ByVal Schema_Name As String = "") As String

        Dim Str_Columns_Name As String = ""

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Not Table_Name.Trim.ToLower.Contains("cep_") Then

            'Verificar se possui dados
            If Table_Structure IsNot Nothing Then

                ' Tables whose name contains "cep_" return "", because only the default list is
                ' searched here. The type is compared in lower case; output is like "valor,taxa"
                ' with no spaces.
                For Each row_data In Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                         p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "") And
                                                                         p.Istr_Data_Type.Replace("`", "").ToLower = "decimal")

                    'Montar a string
                    Str_Columns_Name &= IIf(Str_Columns_Name.Trim <> "", ",", "") & row_data.Istr_Column_Name
                Next
            End If

        End If

        'Atualizar
        Get_Columns_Name_Decimal = Str_Columns_Name

    End Function

    ''' <summary>
    ''' Função que retorna o número da Posição Original
    ''' </summary>
    Public Function Get_Ordinal_Position(ByVal Table_Name As String,
                                         ByVal Column_Name As String,
                                         Optional ByVal Schema_Name As String = "") As Integer

        Dim Result As Integer = 0
        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Table_Name.Trim.ToLower.Contains("cep_") OrElse Schema_Name = Clas_Main.Integracao.BD_Cep_Nss Then
            'Ajustar lista para cep
            List_Table_Structure = Table_Cep_Structure

            'Atribuir nome esquema
            Schema_Name = Clas_Main.Integracao.BD_Cep_Nss
        Else
            'Aplicar a tabela global
            List_Table_Structure = Table_Structure
        End If

        'Verificar se possui dados
        If List_Table_Structure IsNot Nothing Then

            ' Returns 0 when the column is not found.
            For Each row_data In List_Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                          p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", "") And
                                                                          p.Istr_Column_Name.Replace("`", "") = Column_Name.Replace("`", ""))

                'Atribui
                Result = row_data.Iint_Ordinal_Position
            Next
        End If

        'Atualizar
        Get_Ordinal_Position = Result
    End Function

    ''' <summary>
    ''' Função que retorna o Tipo de Dado
    ''' </summary>
    Public Function Get_Data_Type(ByVal Table_Name As String,
                                  ByVal Column_Name As String,
                                  Optional ByVal Schema_Name As String = "") As String

        Dim Result As String = ""
        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Table_Name.Trim.ToLower.Contains("cep_") OrElse Schema_Name = Clas_Main.Integracao.BD_Cep_Nss Then
            'Ajustar lista para cep
            List_Table_Structure = Table_Cep_Structure

            'Atribuir nome esquema
            Schema_Name = Clas_Main.Integracao.BD_Cep_Nss

        ElseIf Schema_Name.Contains("vida_") OrElse Schema_Name = Clas_Main.Integracao.BD_Vida Then
            'Ajustar lista para vida
            List_Table_Structure = Table_Life_Structure

        ElseIf Schema_Name = Clas_Main.Integracao.BD_Almox Then
            'Ajustar lista para almoxarifado
            List_Table_Structure = Table_Warehouse_Structure

        ElseIf Schema_Name = Clas_Main.Integracao.BD_LinkCenter Then
            'Ajustar lista para comercial
            List_Table_Structure = Table_Commercial_Structure

        Else
            'Aplicar a tabela global
            List_Table_Structure = Table_Structure
        End If

        'Verificar se possui dados
        If List_Table_Structure IsNot Nothing Then

            For Each row_data In List_Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                          p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", "") And
                                                                          p.Istr_Column_Name.Replace("`", "") = Column_Name.Replace("`", ""))

                'Atribui
                Result = row_data.Istr_Data_Type
            Next
        End If

        'Atualizar
        Get_Data_Type = Result
    End Function

    ''' <summary>
    ''' Função que retorna o tamanho do Campo caracter
    ''' </summary>
    Public Function Get_Character_Length(ByVal Table_Name As String,
                                         ByVal Column_Name As String,
                                         Optional ByVal Schema_Name As String = "") As String

        ' Returns "" when the column is not found or is not a character column.
        Dim Result As String = ""
        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Table_Name.Trim.ToLower.Contains("cep_") OrElse Schema_Name = Clas_Main.Integracao.BD_Cep_Nss Then
            'Ajustar lista para cep
            List_Table_Structure = Table_Cep_Structure

            'Atribuir nome esquema
            Schema_Name = Clas_Main.Integracao.BD_Cep_Nss
        Else
            'Aplicar a tabela global
            List_Table_Structure = Table_Structure
        End If

        'Verificar se possui dados
        If List_Table_Structure IsNot Nothing Then

            For Each row_data In List_Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                          p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", "") And
                                                                          p.Istr_Column_Name.Replace("`", "") = Column_Name.Replace("`", ""))

                'Atribui
                Result = row_data.Istr_Character_Length
            Next
        End If

        'Atualizar
        Get_Character_Length = Result
    End Function

    ''' <summary>
    ''' Função que retorna a Precisão Numérica
    ''' </summary>
    Public Function Get_Numeric_Precision(ByVal Table_Name As String,
                                          ByVal Column_Name As String,
                                          Optional ByVal Schema_Name As String = "") As Integer

        Dim Result As Integer = 0
        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Table_Name.Trim.ToLower.Contains("cep_") OrElse Schema_Name = Clas_Main.Integracao.BD_Cep_Nss Then
            'Ajustar lista para cep
            List_Table_Structure = Table_Cep_Structure

            'Atribuir nome esquema
            Schema_Name = Clas_Main.Integracao.BD_Cep_Nss
        Else
            'Aplicar a tabela global
            List_Table_Structure = Table_Structure
        End If

        'Verificar se possui dados
        If List_Table_Structure IsNot Nothing Then

            For Each row_data In List_Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                          p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", "") And
                                                                          p.Istr_Column_Name.Replace("`", "") = Column_Name.Replace("`", ""))

                'Atribui
                Result = row_data.Iint_Numeric_Precision
            Next
        End If

        'Atualizar
        Get_Numeric_Precision = Result
    End Function

    ''' <summary>
    ''' Função que retorna a Escala Numérica
    ''' </summary>
    Public Function Get_Numeric_Scale(ByVal Table_Name As String,
                                      ByVal Column_Name As String,
                                      Optional ByVal Schema_Name As String = "") As Integer

        Dim Result As Integer = 0
        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Table_Name.Trim.ToLower.Contains("cep_") OrElse Schema_Name = Clas_Main.Integracao.BD_Cep_Nss Then
            'Ajustar lista para cep
            List_Table_Structure = Table_Cep_Structure

            'Atribuir nome esquema
            Schema_Name = Clas_Main.Integracao.BD_Cep_Nss
        Else
            'Aplicar a tabela global
            List_Table_Structure = Table_Structure
        End If

        'Verificar se possui dados
        If List_Table_Structure IsNot Nothing Then

            For Each row_data In List_Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                          p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", "") And
                                                                          p.Istr_Column_Name.Replace("`", "") = Column_Name.Replace("`", ""))

                'Atribui
                Result = row_data.Iint_Numeric_Scale
            Next
        End If

        'Atualizar
        Get_Numeric_Scale = Result
    End Function

    ''' <summary>
    ''' Função que retorna o comentário de descrição do campo
    ''' </summary>
    Public Function Get_Column_Comment(ByVal Table_Name As String,
                                       ByVal Column_Name As String,
                                       Optional ByVal Schema_Name As String = "") As String

        Dim Result As String = ""
        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Table_Name.Trim.ToLower.Contains("cep_") OrElse Schema_Name = Clas_Main.Integracao.BD_Cep_Nss Then
            'Ajustar lista para cep
            List_Table_Structure = Table_Cep_Structure

            'Atribuir nome esquema
            Schema_Name = Clas_Main.Integracao.BD_Cep_Nss
        Else
            'Aplicar a tabela global
            List_Table_Structure = Table_Structure
        End If

        'Verificar se possui dados
        If List_Table_Structure IsNot Nothing Then

            For Each row_data In List_Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                          p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", "") And
                                                                          p.Istr_Column_Name.Replace("`", "") = Column_Name.Replace("`", ""))

                'Atribui
                Result = row_data.Istr_Column_Comment
            Next
        End If

        'Atualizar
        Get_Column_Comment = Result
    End Function

    ''' <summary>
    ''' Rotina de retornar o comentário da tabela
    ''' </summary>
    Public Function Get_Table_Comment(ByVal Table_Name As String,
                                      Optional ByVal Schema_Name As String = "") As String
        Dim Result As String = ""

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se possui dados
        If Table_Comment IsNot Nothing Then

            ' The comment list is loaded for the default schema only, so other schemas return "".
            For Each row_data In Table_Comment.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                   p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", ""))

                'Atribui
                Result = row_data.Istr_Table_Comment

                ' Stops at the first match, whereas the column lookups keep the last match.
                Exit For
            Next
        End If

        'Atualizar
        Get_Table_Comment = Result
    End Function

    ''' <summary>
    ''' Retorna um array com todas as tabelas de outro banco de dados que refere da tabela parametrizada
    ''' </summary>
    ''' <param name="Block_Tables">True para tabelas bloqueadas e False para liberadas</param>
    ''' <returns>Listas de tabelas referenciadas</returns>
    Public Function Get_Referenced_Tables(ByVal Table_Name As String,
                                          Optional ByVal Schema_Name As String = "",
                                          Optional ByVal Ignored_Tables As String = "",
                                          Optional ByVal Block_Tables As Boolean = False) As String()

        ' The result is built as a comma-joined string and split at the end. When nothing matches,
        ' Split of "" returns a one-element array holding "", not an empty array. Callers must
        ' test for that.
        Dim Result As String = String.Empty
        Dim List_Referenced_Table As IEnumerable(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se possui dados
        If Table_Referenced IsNot Nothing Then

            ' With Block_Tables False, every foreign key pointing at the table counts. With True,
            ' only keys whose delete rule is not CASCADE count. Schema_Name filters the referenced
            ' side only. Table_Referenced is loaded for the default schema on both sides, so any
            ' other schema finds nothing.
            If Not Block_Tables Then
                'Reatribuir a lista
                List_Referenced_Table = Table_Referenced.FindAll(Function(p) p.Istr_Referenced_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                             p.Istr_Referenced_Table_Name.Replace("`", "") = Table_Name.Replace("`", ""))
            Else
                'Reatribuir a lista                
                List_Referenced_Table = Table_Referenced.FindAll(Function(p) p.Istr_Referenced_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                             p.Istr_Referenced_Table_Name.Replace("`", "") = Table_Name.Replace("`", "") And
                                                                             p.Ibln_Block_Exclude = True)
            End If

            For Each row_data In List_Referenced_Table

                ' Ignored_Tables is matched by substring, lower-cased and without backticks,
                ' against "," & table name. Each entry therefore needs a leading comma, e.g.
                ' ",os,item".
                If Ignored_Tables.Trim.Length = 0 Then
                    'Verificar se não já foi inserido
                    If Not ("," & Result & ",").Contains("," & row_data.Istr_Table_Name & ",") Then
                        'Montar a string
                        Result &= IIf(Result.Trim.Length > 0, ",", "") & row_data.Istr_Table_Name
                    End If
                Else
                    'Verificar se não está dentro das tabelas a ser ignorado
                    If Not Ignored_Tables.ToLower.Replace("`", "").Contains("," & row_data.Istr_Table_Name.ToLower.Replace("`", "")) Then
                        'Verificar se não já foi inserido
                        If Not ("," & Result & ",").Contains("," & row_data.Istr_Table_Name & ",") Then
                            'Montar a string
                            Result &= IIf(Result.Trim.Length > 0, ",", "") & row_data.Istr_Table_Name
                        End If
                    End If
                End If
            Next
        End If

        'Atualizar
        Get_Referenced_Tables = Split(Result, ",")
    End Function

    ''' <summary>
    ''' Retorna um array com todas as colunas de outro banco de dados que refere da tabela parametrizada
    ''' </summary>
    ''' <param name="Referenced_Table_Name">Nome da tabela no outro banco</param>
    ''' <param name="Table_Name">Nome da tabela no banco local</param>
    ''' <param name="Referenced_Schema_Name">Nome do outro banco de dados a qual deu a referencia com o atual</param>
    ''' <param name="Schema_Name">Nome do banco a qual pertence a tabela no banco local</param>
    Public Function Get_Referenced_Columns(ByVal Referenced_Table_Name As String,
                                           ByVal Table_Name As String,
                                           Optional ByVal Referenced_Schema_Name As String = "",
                                           Optional ByVal Schema_Name As String = "") As String()

        Dim Result As String = String.Empty

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se foi atribuido
        If Referenced_Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Referenced_Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se possui dados
        If Table_Referenced IsNot Nothing Then

            ' Returns the local columns of Table_Name that point at Referenced_Table_Name, in load
            ' order.
            For Each row_data In Table_Referenced.FindAll(Function(p) p.Istr_Referenced_Schema_Name.Replace("`", "") = Referenced_Schema_Name.Replace("`", "") And
                                                                         p.Istr_Referenced_Table_Name.Replace("`", "") = Referenced_Table_Name.Replace("`", "") And
                                                                         p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                         p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", ""))

                'Montar a string
                Result &= IIf(Result.Trim.Length > 0, ",", "") & row_data.Istr_Column_Name
            Next
        End If

        'Atualizar
        Get_Referenced_Columns = Split(Result, ",")
    End Function

    ''' <summary>
    ''' Retorna a tabela Referenciada a partir do nome da Coluna
    ''' </summary>
    ''' <param name="Table_Name">Nome da tabela a qual a coluna pertence</param>
    ''' <param name="Column_Name">Nome da coluna a qual refere</param>
    ''' <param name="Schema_Name">Nome do schema a qual a tabela pertence</param>
    ''' <param name="Referenced_Schema_Name">Nome do Schema a qual refere outra tabela</param>
    Public Function Get_Referenced_Table_Name_In_Column_Name(ByVal Table_Name As String,
                                                             ByVal Column_Name As String,
                                                             Optional ByVal Schema_Name As String = "",
                                                             Optional ByVal Referenced_Schema_Name As String = "") As String

        Dim Result As String = String.Empty

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se foi atribuido
        If Referenced_Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Referenced_Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se possui dados
        If Table_Referenced IsNot Nothing Then

            ' Returns "" when the column is not a foreign key. If several rows matched, the last
            ' one would win.
            For Each row_data In Table_Referenced.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                         p.Istr_Referenced_Schema_Name.Replace("`", "") = Referenced_Schema_Name.Replace("`", "") And
                                                                         p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "") And
                                                                         p.Istr_Column_Name.Replace("`", "") = Column_Name.Replace("`", ""))

                'Atribui
                Result = row_data.Istr_Referenced_Table_Name
            Next
        End If

        'Atualizar
        Get_Referenced_Table_Name_In_Column_Name = Result
    End Function

    ''' <summary>
    ''' Retorna todas as tabelas existente que possue a coluna informada
    ''' </summary>
    Public Function Get_Tables_Name_Referenced_Table_Name_In_Column_Name(ByVal Referenced_Table_Name As String,
                                                                         ByVal Referenced_Column_Name As String,
                                                                         Optional ByVal Schema_Name As String = "",
                                                                         Optional ByVal Referenced_Schema_Name As String = "") As String()

        Dim Result As String = String.Empty

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se foi atribuido
        If Referenced_Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Referenced_Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se possui dados
        If Table_Referenced IsNot Nothing Then

            ' Only keys whose local column has the same name as the referenced column are
            ' returned. Referenced_Column_Name is compared to both.
            For Each row_data In Table_Referenced.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                         p.Istr_Referenced_Schema_Name.Replace("`", "") = Referenced_Schema_Name.Replace("`", "") And
                                                                         p.Istr_Referenced_Table_Name.Replace("`", "") = Referenced_Table_Name.Replace("`", "") And
                                                                         p.Istr_Referenced_Column_Name.Replace("`", "") = Referenced_Column_Name.Replace("`", "") And
                                                                         p.Istr_Column_Name.Replace("`", "") = Referenced_Column_Name.Replace("`", ""))

                'Montar a string
                Result &= IIf(Result.Trim.Length > 0, ",", "") & row_data.Istr_Table_Name
            Next
        End If

        'Atualizar
        Get_Tables_Name_Referenced_Table_Name_In_Column_Name = Split(Result, ",")
    End Function

    ''' <summary>
    ''' Retorna os nomes de todas as tabelas que contenha um nome parcial no nome e exclui outro nome parcial
    ''' </summary>
    ''' <param name="Value_Contains">Contém</param>
    ''' <param name="Not_Contains">Não contém</param>
    ''' <param name="Schema_Name">Nome do banco da tabela local</param>
    Public Function Get_Tables_Name_Contains(ByVal Value_Contains As String,
                                             ByVal Not_Contains As String,
                                             Optional ByVal Tables_Exclude As String = "",
                                             Optional ByVal Schema_Name As String = "") As String()

        ' Tables_Exclude is a case-sensitive substring test on the raw table name.
        Dim Result As String = String.Empty

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se possui dados
        If Table_Structure IsNot Nothing Then

            ' Both filters are case-insensitive substring tests. An empty Not_Contains excludes
            ' every table, because every name contains "". Table_Structure holds one row per
            ' column, so the same table name repeats and is skipped once already in Result, as a
            ' whole comma-separated name.
            For Each row_data In Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                     p.Istr_Table_Name.Replace("`", "").ToLower.Contains(Value_Contains.ToLower) And
                                                                     Not p.Istr_Table_Name.Replace("`", "").ToLower.Contains(Not_Contains.ToLower))

                'Verificar se não está nos ignorados
                If Not Tables_Exclude.Contains(row_data.Istr_Table_Name) Then
                    'Verificar se não já foi inserido
                    If Not ("," & Result & ",").Contains("," & row_data.Istr_Table_Name & ",") Then
                        'Montar a string
                        Result &= IIf(Result.Trim.Length > 0, ",", "") & row_data.Istr_Table_Name
                    End If
                End If
            Next
        End If

        'Atualizar
        Get_Tables_Name_Contains = Split(Result, ",")
    End Function

    ''' <summary>
    ''' Retorna todas as tabelas existe que porque há essa tabela
    ''' </summary>
    ''' <param name="Table_Name">Nome da tabela</param>
    ''' <param name="Schema_Name">Nome do banco da tabela local</param>
    Public Function Get_Referenced_Tables_In_Table_Name(ByVal Table_Name As String,
                                                        Optional ByVal Schema_Name As String = "") As String()

        Dim Result As String = String.Empty

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se possui dados
        If Table_Referenced IsNot Nothing Then

            ' One entry is added per foreign key column, so a table referenced through two columns
            ' appears twice. Duplicates are not removed here.
            For Each row_data In Table_Referenced.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                      p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", ""))

                'Montar a string
                Result &= IIf(Result.Trim.Length > 0, ",", "") & row_data.Istr_Referenced_Table_Name
            Next
        End If

        'Atualizar
        Get_Referenced_Tables_In_Table_Name = Split(Result, ",")
    End Function

    ''' <summary>
    ''' Função que retorna uma string com o nome de todas as colunas
    ''' </summary>
    ''' <param name="Table_Name">Tabela para verificar as colunas</param>
    ''' <param name="Schema_Name">Nome do banco a qual a tabela pertence</param>
    Public Function Get_Columns_Name(ByVal Table_Name As String, Optional ByVal Schema_Name As String = "") As String

        Dim Result As String = String.Empty

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Not Table_Name.Trim.ToLower.Contains("cep_") Then

            'Verificar se possui dados
            If Table_Structure IsNot Nothing Then

                ' Columns come out in ordinal order, because the list was loaded ordered by table
                ' and position. CEP tables return "".
                For Each row_data In Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                         p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", ""))

                    'Montar a string
                    Result &= IIf(Result.Trim <> "", ",", "") & row_data.Istr_Column_Name
                Next
            End If

        End If

        'Atualizar
        Get_Columns_Name = Result
    End Function

    ''' <summary>
    ''' Função que retorna uma string com o nome de todas as colunas que contém a sequência de strings
    ''' </summary>
    Public Function Get_Columns_Name_In_Column_Name(ByVal Table_Name As String,
                                                    ByVal Column_Name As String,
                                                    Optional ByVal Ignored_Column_Name As Boolean = False,
                                                    Optional ByVal Schema_Name As String = "") As String()

        ' Split on an empty result gives one "" element.
        Dim Result As String = ""

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se possui dados
        If Table_Structure IsNot Nothing Then

            ' Column_Name is a substring filter. With Ignored_Column_Name set, the exact name is
            ' dropped; that comparison keeps backticks and is exact, so `id` would not drop id.
            For Each row_data In Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                     p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "") And
                                                                     p.Istr_Column_Name.Replace("`", "").Contains(Column_Name.Replace("`", "")))

                'Verificar o parametro
                If Ignored_Column_Name Then
                    'Verificar condição
                    If row_data.Istr_Column_Name <> Column_Name Then
                        'Montar a string
                        Result &= IIf(Result.Trim.Length > 0, ",", "") & row_data.Istr_Column_Name
                    End If
                Else
                    'Montar a string
                    Result &= IIf(Result.Trim.Length > 0, ",", "") & row_data.Istr_Column_Name
                End If
            Next
        End If

        'Atualizar
        Get_Columns_Name_In_Column_Name = Split(Result, ",")
    End Function

    ''' <summary>
    ''' Retorna o tipo a partir do tipo de dados
    ''' </summary>
    Public Function Get_Type(ByVal Data_Type As String) As String
        'Ajustar a variável
        Dim Result As String = ""

        'Verificar Data_Type
        Select Case Data_Type.ToString
            ' bigint is mapped to double, which is exact only up to 2^53; 9007199254740993 reads
            ' back as 9007199254740992. DATA_TYPE from the catalog carries no length, so
            ' tinyint(1) arrives as "tinyint" and becomes integer. Only "bit" maps to boolean.
            Case "bigint", "numeric", "decimal", "double"

                'Número Real
                Result = "double"

            Case "int", "smallint", "tinyint"

                'Número Inteiro
                Result = "integer"

            Case "bit"

                'Booleana
                Result = "boolean"

            Case "datetime"

                'Data e hora
                Result = "datetime"

            Case "date"

                'Data
                Result = "date"

            Case "longblob", "blob"

                'Imagem
                Result = "image"

            Case Else

                'String
                Result = "string"

        End Select

        'Atualizar
        Get_Type = Result
    End Function

    ''' <summary>
    ''' Retorna o tipo variant a partir do tipo de dados
    ''' </summary>
    Public Function Get_Variant_Type(ByVal Data_Type As String) As VariantType
        'Ajustar a variável
        Dim Result As VariantType = VariantType.Empty

        'Verificar Data_Type
        Select Case Data_Type
            ' This mapping must stay in step with Get_Type. Names are compared as given, so they
            ' must be lower case, as the catalog returns them. Unlisted types such as time,
            ' timestamp, float and mediumint fall to String.
            Case "bigint", "numeric", "decimal", "double"

                'Número Real
                Result = VariantType.Double

            Case "int", "smallint", "tinyint"

                'Número Inteiro
                Result = VariantType.Integer

            Case "bit"

                'Booleana
                Result = VariantType.Boolean

            ' Unlike Get_Type, date and datetime both map to Date here.
            Case "datetime", "date"

                'Data
                Result = VariantType.Date

            ' Blob types map to VariantType.Byte, not to a byte array type.
            Case "longblob", "blob"

                'Imagem
                Result = VariantType.Byte

            Case Else

                'String
                Result = VariantType.String

        End Select

        'Retorno
        Get_Variant_Type = Result
    End Function

    ''' <summary>
    ''' Validar se o campo existe na tabela
    ''' </summary>
    ''' <param name="Table_Name">Nome da tabela</param>
    ''' <param name="Column_Name">Nome do campo</param>
    ''' <param name="Schema_Name">Nome do esquema da tabela</param>
    ''' <returns>True existe e False não existe</returns>
    Public Function Valid_Column_Exists(ByVal Table_Name As String,
                                        ByVal Column_Name As String,
                                        Optional ByVal Schema_Name As String = "") As Boolean

        ' The routing here differs from the other lookups. It uses Contains for the Medição and
        ' Vida schemas, so any schema name containing them goes to that list. The Almox and
        ' Comercial lists are never checked here.
        Dim Result As Boolean = False
        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Table_Name.Trim.ToLower.Contains("cep_") OrElse Schema_Name = Clas_Main.Integracao.BD_Cep_Nss Then
            'Ajustar lista para cep
            List_Table_Structure = Table_Cep_Structure

            'Atribuir nome esquema
            Schema_Name = Clas_Main.Integracao.BD_Cep_Nss

        ElseIf Clas_Main.Integracao.BD_Medicao.Length > 0 AndAlso Schema_Name.Contains(Clas_Main.Integracao.BD_Medicao) Then
            'Ajustar lista para Medicao
            List_Table_Structure = Table_Meterage_Structure

        ElseIf Clas_Main.Integracao.BD_Vida.Length > 0 AndAlso Schema_Name.Contains(Clas_Main.Integracao.BD_Vida) Then
            'Ajustar lista para Vida
            List_Table_Structure = Table_Life_Structure

        Else
            'Aplicar a tabela global
            List_Table_Structure = Table_Structure
        End If

        'Verificar se possui dados
        If List_Table_Structure IsNot Nothing Then

            ' The loop keeps running after a match, but Result only ever moves to True.
            For Each row_data In List_Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                          p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", "") And
                                                                          p.Istr_Column_Name.Replace("`", "") = Column_Name.Replace("`", ""))

                'Significa que encontrou
                Result = True
            Next
        End If

        'Atualizar
        Valid_Column_Exists = Result

    End Function

    ''' <summary>
    ''' Validar se a tabela existe no banco
    ''' </summary>
    ''' <param name="Table_Name">Nome da tabela</param>
    ''' <param name="Schema_Name">Nome do esquema da tabela</param>
    ''' <returns>True existe e False não existe</returns>
    Public Function Valid_Table_Exists(ByVal Table_Name As String, Optional ByVal Schema_Name As String = "") As Boolean

        ' Only the CEP list and the default-schema list are searched. A table in the Vida,
        ' Medição, Almox or Comercial schemas returns False even if it exists.
        Dim Result As Boolean = False
        Dim List_Table_Structure As List(Of Clas_Structure_Table) = New List(Of Clas_Structure_Table)

        'Verificar se foi atribuido
        If Schema_Name.Trim.Length = 0 Then
            'Igualar a string com o nome do esquema
            Schema_Name = Clas_MySQL.MySql_Schema_Name
        End If

        'Verificar se é cep
        If Table_Name.Trim.ToLower.Contains("cep_") OrElse Schema_Name = Clas_Main.Integracao.BD_Cep_Nss Then
            'Ajustar lista para cep
            List_Table_Structure = Table_Cep_Structure

            'Atribuir nome esquema
            Schema_Name = Clas_Main.Integracao.BD_Cep_Nss
        Else
            'Aplicar a tabela global
            List_Table_Structure = Table_Structure
        End If

        'Verificar se possui dados
        If List_Table_Structure IsNot Nothing Then

            For Each row_data In List_Table_Structure.FindAll(Function(p) p.Istr_Schema_Name.Replace("`", "") = Schema_Name.Replace("`", "") And
                                                                          p.Istr_Table_Name.Replace("`", "") = Table_Name.Replace("`", "").Replace("cep_", ""))

                'Significa que encontrou
                Result = True

                ' Table_Structure has one row per column, so the first match proves the table
                ' exists.
                Exit For
            Next
        End If

        'Atualizar
        Valid_Table_Exists = Result

    End Function

End Module
