' Finds which table a laudo belongs to and that table's comment, creates a laudo with its detail
' rows and links it to a source record, and builds UPDATE statements that move rows in three ponto
' notável child tables from one point to another. Both lookup functions scan the tables that
' Get_Referenced_Tables returns for "laudo" in the Falcon database and stop at the first table
' holding a row with the given id_laudo. Add_Laudo reads the distributor, collaborator, sector and
' destination-type descriptors first. It then inserts the header, reads back the new id, inserts
' the detail rows and finally sets id_laudo on the source record. The three Get_Query_Trf
' functions only return SQL text, and the caller runs it.
Imports System
Imports TatukGIS.NDK
Imports Falcon_Sup
Imports ADODB

Partial Public Module Mod_Query

#Region "Laudo"

    ''' <summary>
    ''' Retorna o nome da Tabela Origem do Laudo(Trafo/Chave/Regulador/RamlUC/RamAT)
    ''' </summary>
    Public Function Get_Table_Name_Origin_Laudo(ByVal Id_Laudo As Double) As String

        ' Stays empty when no referencing table holds the id, so callers get an empty string and
        ' never Nothing.
        Dim _Result As String = String.Empty

        '-> Tabelas que o seu Registro tem o Laudo 
        Dim _Tables_Affected = Get_Referenced_Tables("laudo", Clas_Main.Integracao.BD_Falcon.Replace("`", ""), "", False)

        ' The first match wins, so if several tables hold the same id_laudo, the order of the list
        ' from Get_Referenced_Tables decides which name is returned.
        For Each _Table_Affected In _Tables_Affected
            ' Backticks are stripped only from the copy passed to Valid_Registry_Table, so the
            ' returned name keeps any backticks the list carried. The Double id is concatenated
            ' into the filter, so 42 gives "id_laudo = 42".
            If Valid_Registry_Table("id_laudo", _Table_Affected.Replace("`", ""), "id_laudo = " & Id_Laudo, Clas_Main.Integracao.BD_Falcon.Replace("`", "")) Then
                _Result = _Table_Affected
                Exit For
            End If
        Next

        Return _Result

    End Function

    '-> Retorna o nome do Objeto(tabela) que tem o Laudo
    Public Function Get_Table_Comment_Origin_Laudo(ByVal Id_Laudo As Double) As String

        ' Stays empty when no table matches, and then the prefix removal on return has nothing to
        ' change.
        Dim _Result As String = String.Empty

        '-> Tabelas que o seu Registro tem o Laudo
        Dim _Tables_Affected = Get_Referenced_Tables("laudo", Clas_Main.Integracao.BD_Falcon.Replace("`", ""), "", False)

        For Each _Table_Affected In _Tables_Affected

            If Valid_Registry_Table("id_laudo", _Table_Affected.Replace("`", ""), "id_laudo = " & Id_Laudo, Clas_Main.Integracao.BD_Falcon.Replace("`", "")) Then
                ' Removes backticks and every "_dmv" from the name before reading its comment, so
                ' "`abc_dmv`" reads the comment of table abc.
                _Result = Get_Table_Comment(_Table_Affected.Replace("`", "").Replace("_dmv", ""), Clas_Main.Integracao.BD_Falcon.Replace("`", ""))
                Exit For
            End If

        Next

        ' Each Replace acts anywhere in the text, not only at the start, so a comment "Cadastro de
        ' Trafos" returns "Trafos".
        Return _Result.Replace("Cadastro de ", "").Replace("Cadastro do ", "").Replace("Cadastro da ", "")

    End Function

    ''' <summary>
    ''' Adiciona Laudo na Tabela de Laudos
    ''' </summary>
    ''' <returns>id</returns>
    Public Function Add_Laudo(ByVal Table_Name As String, ByVal Id_Table_Name As Double, ByVal Dt_Laudo As Date, _
                                               ByVal Id_Laudo_Almox As Double, ByVal Ds_Laudo_Almox As String, _
                                               ByVal Parecer As String, ByVal Inconsistencia As String, _
                                               ByVal Id_Material_Almox() As Double, ByVal Ds_Material_Almox() As String, _
                                               ByVal Id_Tipo_Laudo_Destino As Double, _
                                               Optional ByVal Qt_Fios As Integer = 0, _
                                               Optional ByVal Vl_Comprimento As Double = 0, _
                                               Optional ByVal Vl_Total_Comprimento As Double = 0, _
                                               Optional ByVal Vl_Comprimento_Extra As Double = 0, _
                                               Optional ByVal Vl_Total_Kg_Fase As Double = 0, _
                                               Optional ByVal Vl_Total_Kg_Neutro As Double = 0, _
                                               Optional ByVal Nr_Serie As String = "", _
                                               Optional ByVal Ctrl_Par As Boolean = False) As Double

        ' Takes the new laudo id on success, or 0 after an error or when no id was obtained.
        Dim _Result As Double

        Dim _Id_Laudo As Double = 0
        Dim _Query As String = String.Empty

        ' Uses the distributor marked padrao = 1. This lookup and the others before the Try sit
        ' outside it, so exceptions they raise are not handled by the Catch below.
        Dim _Id_Distribuidora_Conf As Double = Get_Value_Field_Table("id", Clas_Objetos.CO_Table_Distribuidora, "`padrao` = 1 ", 0, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim _Sg_Distribuidora_Conf As String = Get_Value_Field_Table("sigla", Clas_Objetos.CO_Table_Distribuidora, "`id` = " & _Id_Distribuidora_Conf, "", Clas_Main.Integracao.BD_Falcon, False, False)
        Dim _Ds_Distribuidora_Conf As String = Get_Value_Field_Table("descricao", Clas_Objetos.CO_Table_Distribuidora, "`id` = " & _Id_Distribuidora_Conf, "", Clas_Main.Integracao.BD_Falcon, False, False)

        ' Finds the collaborator through the logged-in user's id. When none is found the id is 0,
        ' and the sector lookups then filter on "id = 0".
        Dim _Id_Colaborador As Double = Get_Value_Field_Table("`id`", Clas_Objetos.CO_Table_Colaborador, "`id_user` = " & Clas_Main.Usuario.Id, 0, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim _Sg_Colaborador As String = Get_Value_Field_Table("sigla", Clas_Objetos.CO_Table_Colaborador, "id = " & _Id_Colaborador, "", Clas_Main.Integracao.BD_Falcon, False, False)
        Dim _Ds_Colaborador As String = Get_Value_Field_Table("descricao", Clas_Objetos.CO_Table_Colaborador, "id = " & _Id_Colaborador, "", Clas_Main.Integracao.BD_Falcon, False, False)

        Dim _Id_Setor_Colaborador As Double = Get_Value_Field_Table("id_setor", Clas_Objetos.CO_Table_Colaborador, "id = " & _Id_Colaborador, 0, Clas_Main.Integracao.BD_Falcon, False, False)
        Dim _Sg_Setor_Colaborador As String = Get_Value_Field_Table("sg_setor", Clas_Objetos.CO_Table_Colaborador, "id = " & _Id_Colaborador, "", Clas_Main.Integracao.BD_Falcon, False, False)
        Dim _Ds_Setor_Colaborador As String = Get_Value_Field_Table("ds_setor", Clas_Objetos.CO_Table_Colaborador, "id = " & _Id_Colaborador, "", Clas_Main.Integracao.BD_Falcon, False, False)

        ' Destination-type sigla and description are read once here and repeated on every detail
        ' row.
        Dim _Sg_Tipo_Laudo_Destino As String = Get_Value_Field_Table("sigla", "tipo_laudo_destino", "id = " & Id_Tipo_Laudo_Destino, "", Clas_Main.Integracao.BD_Falcon, False, False)
        Dim _Ds_Tipo_Laudo_Destino As String = Get_Value_Field_Table("descricao", "tipo_laudo_destino", "id = " & Id_Tipo_Laudo_Destino, "", Clas_Main.Integracao.BD_Falcon, False, False)
        Try

            ' Origin and laudo type are fixed to 1/'F'/'Falcon' and 1/'D'/'Desativação (UC/UAR)'
            ' whatever the caller passes. IIf writes NULL for ids that are 0 or less, and
            ' Set_String_MySql_Id receives each id next to its text. Table_Name and Id_Table_Name
            ' play no part in this header row.
            _Query = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`laudo` SET " & vbNewLine & _
                     " `dt_laudo` = '" & Clas_Main.Set_Date_MySql(Dt_Laudo, False) & "'" & vbNewLine & _
                     ",`id_distribuidora` = " & IIf(_Id_Distribuidora_Conf > 0, _Id_Distribuidora_Conf, "NULL") & vbNewLine & _
                     ",`sg_distribuidora` = " & Clas_Main.Set_String_MySql_Id(_Id_Distribuidora_Conf, _Sg_Distribuidora_Conf, True) & vbNewLine & _
                     ",`ds_distribuidora` = " & Clas_Main.Set_String_MySql_Id(_Id_Distribuidora_Conf, _Ds_Distribuidora_Conf, True) & vbNewLine & _
                     ",`id_tipo_laudo_origem` = 1" & vbNewLine & _
                     ",`sg_tipo_laudo_origem` = 'F'" & vbNewLine & _
                     ",`ds_tipo_laudo_origem` = 'Falcon'" & vbNewLine & _
                     ",`id_tipo_laudo` = 1" & vbNewLine & _
                     ",`sg_tipo_laudo` = 'D'" & vbNewLine & _
                     ",`ds_tipo_laudo` = 'Desativação (UC/UAR)'" & vbNewLine & _
                     ",`id_colaborador` = " & IIf(_Id_Colaborador > 0, _Id_Colaborador, "NULL") & vbNewLine & _
                     ",`sg_colaborador` = " & Clas_Main.Set_String_MySql_Id(_Id_Colaborador, _Sg_Colaborador, True) & vbNewLine & _
                     ",`ds_colaborador` = " & Clas_Main.Set_String_MySql_Id(_Id_Colaborador, _Ds_Colaborador, True) & vbNewLine & _
                     ",`id_setor` = " & IIf(_Id_Setor_Colaborador > 0, _Id_Setor_Colaborador, "NULL") & vbNewLine & _
                     ",`sg_setor` = " & Clas_Main.Set_String_MySql_Id(_Id_Setor_Colaborador, _Sg_Setor_Colaborador, True) & vbNewLine & _
                     ",`ds_setor` = " & Clas_Main.Set_String_MySql_Id(_Id_Setor_Colaborador, _Ds_Setor_Colaborador, True) & vbNewLine & _
                     ",`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & vbNewLine & _
                     ",`ds_laudo_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & vbNewLine & _
                     ",`parecer` = '" & Clas_Main.Set_String_MySql(Parecer, True) & "'" & vbNewLine & _
                     ",`inconsistencia` = '" & Clas_Main.Set_String_MySql(Inconsistencia, True) & "'" & vbNewLine & _
                     ",`ativo` = 1" & vbNewLine & _
                     ",`dt_cadastro` =  CURRENT_TIMESTAMP()" & vbNewLine & _
                     ",`ctrl_upd` = 1" & vbNewLine & _
                     ",`ctrl_alx` = 0" & vbNewLine & _
                     ",`ctrl_par` = " & IIf(Ctrl_Par, 1, 0) & vbNewLine & _
                     Set_User_Table_Name("", "")
            Clas_MySQL.Adodb_Connection.Execute(_Query)

            ' Reads the id straight after the header insert, so the detail rows and the link below
            ' point at the row just written.
            _Id_Laudo = Get_Last_Insert_ID("`laudo`", Clas_Main.Integracao.BD_Falcon)

            ' If no id is obtained, no detail rows or link are written, and 0 is returned.
            If _Id_Laudo > 0 Then

                ' Ds_Material_Almox is indexed with the same i, so it must cover at least the
                ' bounds of Id_Material_Almox. Otherwise the index error reaches the Catch and 0
                ' is returned after the header was already inserted.
                For i As Integer = Id_Material_Almox.GetLowerBound(0) To Id_Material_Almox.GetUpperBound(0)

                    ' Ids of 0 or less are skipped, so inside this block the IIf on
                    ' Id_Material_Almox(i) always takes its positive branch.
                    If Id_Material_Almox(i) > 0 Then

                        ' Every detail row gets the same quantity, length, weight and serial
                        ' values. Negative numbers become 0, so Vl_Comprimento = -5 is stored as
                        ' 0, and a Nothing Nr_Serie is stored as an empty string.
                        _Query = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`laudo_det` SET " & vbNewLine & _
                                 " `id_laudo` = " & _Id_Laudo & vbNewLine & _
                                 ",`id_material_almox` = " & IIf(Id_Material_Almox(i) > 0, Id_Material_Almox(i), "NULL") & vbNewLine & _
                                 ",`ds_material_almox` = " & Clas_Main.Set_String_MySql_Id(Id_Material_Almox(i), Ds_Material_Almox(i), True) & vbNewLine & _
                                 ",`qt_fios` = " & IIf(Qt_Fios > 0, Qt_Fios, 0) & vbNewLine & _
                                 ",`vl_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Vl_Comprimento > 0, Vl_Comprimento, 0)) & vbNewLine & _
                                 ",`vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Vl_Total_Comprimento > 0, Vl_Total_Comprimento, 0)) & vbNewLine & _
                                 ",`vl_comprimento_extra` = " & Clas_Main.Set_Double_MySql(IIf(Vl_Comprimento_Extra > 0, Vl_Comprimento_Extra, 0)) & vbNewLine & _
                                 ",`vl_total_kg_fase` = " & Clas_Main.Set_Double_MySql(IIf(Vl_Total_Kg_Fase > 0, Vl_Total_Kg_Fase, 0)) & vbNewLine & _
                                 ",`vl_total_kg_neutro` = " & Clas_Main.Set_Double_MySql(IIf(Vl_Total_Kg_Neutro > 0, Vl_Total_Kg_Neutro, 0)) & vbNewLine & _
                                 ",`nr_serie` = '" & Clas_Main.Set_String_MySql(IIf(IsNothing(Nr_Serie) = False, Nr_Serie, ""), True) & "'" & vbNewLine & _
                                 ",`id_tipo_laudo_destino` = " & IIf(Id_Tipo_Laudo_Destino > 0, Id_Tipo_Laudo_Destino, "NULL") & vbNewLine & _
                                 ",`sg_tipo_laudo_destino` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Laudo_Destino, _Sg_Tipo_Laudo_Destino, True) & vbNewLine & _
                                 ",`ds_tipo_laudo_destino` = " & Clas_Main.Set_String_MySql_Id(Id_Tipo_Laudo_Destino, _Ds_Tipo_Laudo_Destino, True) & vbNewLine & _
                                 Set_User_Table_Name("", "")
                        Clas_MySQL.Adodb_Connection.Execute(_Query)

                    End If

                Next

                ' Table_Name loses its backticks and carries no database prefix, so it resolves
                ' against the connection's current schema. For example, "`trafo`" with
                ' Id_Table_Name 10 and new id 5 gives UPDATE `trafo` SET `id_laudo` = 5 WHERE `id`
                ' = 10.
                _Query = "UPDATE `" & Table_Name.Replace("`", "") & "` SET " & _
                                "`id_laudo` = " & _Id_Laudo & _
                            " WHERE `id` = " & Id_Table_Name
                Clas_MySQL.Adodb_Connection.Execute(_Query)

            End If

            _Result = _Id_Laudo

        Catch ex As Exception
            ' Prefers the description of the last ADO connection error over the .NET exception
            ' message, because the provider's text is usually more specific.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
            ' A failure returns 0, the same value as the case where no id was obtained, so callers
            ' cannot tell the two apart.
            _Result = 0
        End Try

        Return _Result

    End Function

#End Region

#Region "Pontos Notáveis"

    ''' <summary>
    ''' Builds a multi-table UPDATE joining the uso mútuo table (t1) with ponto notável (t2). Rows
    ''' whose CO_Column_Id_Ponto_Notavel equals the old id take the new point's id, sigla and
    ''' descricao and get dt_movimento set to Date_Value. If no point has the new id, the join
    ''' matches nothing and no row changes.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Mutual_Use(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double, ByVal Date_Value As Date) As String

        Dim _Result As String = String.Empty

        ' The Space calls only indent the SQL text. Set_User_Table_Name receives the t1 alias, and
        ' its output follows the date assignment in the SET list.
        _Result = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel_Usuo_Mutuo.Replace("`", "") & "` `t1`, " & vbNewLine & Space(7) & _
                    "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t2` SET " & vbNewLine & _
                    Space(5) & "  `t1`.`id_ponto_notavel` = `t2`.`id`" & vbNewLine & _
                    Space(5) & ", `t1`.`sg_ponto_notavel` = `t2`.`sigla`" & vbNewLine & _
                    Space(5) & ", `t1`.`ds_ponto_notavel` = `t2`.`descricao`" & vbNewLine & _
                    Space(5) & ", `t1`.`dt_movimento` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbNewLine & _
                    Space(5) & Set_User_Table_Name("", "`t1`") & vbNewLine & _
                    Space(1) & "WHERE `t1`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbNewLine & _
                    Space(3) & "AND `t2`.`id` = " & Id_Notable_Point_New & ";"

        Return _Result

    End Function

    ''' <summary>
    ''' Same statement shape as the uso mútuo query, but it targets the proteções table, and its
    ''' date column is dt_movimentacao instead of dt_movimento.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Protected(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double, ByVal Date_Value As Date) As String

        Dim _Result As String = String.Empty

        ' The filter reads the column named by CO_Column_Id_Ponto_Notavel, while SET always writes
        ' the literal `id_ponto_notavel`, so the two agree only when that constant names the same
        ' column.
        _Result = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel_Protecoes.Replace("`", "") & "` `t1`, " & vbNewLine & Space(7) & _
                    "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t2` SET " & vbNewLine & _
                    Space(5) & "  `t1`.`id_ponto_notavel` = `t2`.`id`" & vbNewLine & _
                    Space(5) & ", `t1`.`sg_ponto_notavel` = `t2`.`sigla`" & vbNewLine & _
                    Space(5) & ", `t1`.`ds_ponto_notavel` = `t2`.`descricao`" & vbNewLine & _
                    Space(5) & ", `t1`.`dt_movimentacao` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbNewLine & _
                    Space(5) & Set_User_Table_Name("", "`t1`") & vbNewLine & _
                    Space(1) & "WHERE `t1`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbNewLine & _
                    Space(2) & "AND `t2`.`id` = " & Id_Notable_Point_New & ";"

        Return _Result

    End Function

    ''' <summary>
    ''' Same statement shape as the uso mútuo query, targeting the estruturas table and writing
    ''' dt_movimento. Like the other two, it returns the text without executing it.
    ''' </summary>
    Public Function Get_Query_Trf_Notable_Point_Structure(ByVal Id_Notable_Point_New As Double, ByVal Id_Notable_Point_Old As Double, ByVal Date_Value As Date) As String

        Dim _Result As String = String.Empty

        ' Both the database and the table constants have their backticks stripped and are then
        ' re-quoted, so values given with or without backticks produce the same identifiers.
        _Result = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel_Estruturas.Replace("`", "") & "` `t1`, " & vbNewLine & Space(7) & _
                    "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Ponto_Notavel.Replace("`", "") & "` `t2` SET " & vbNewLine & _
                    Space(5) & "  `t1`.`id_ponto_notavel` = `t2`.`id`" & vbNewLine & _
                    Space(5) & ", `t1`.`sg_ponto_notavel` = `t2`.`sigla`" & vbNewLine & _
                    Space(5) & ", `t1`.`ds_ponto_notavel` = `t2`.`descricao`" & vbNewLine & _
                    Space(5) & ", `t1`.`dt_movimento` = '" & Clas_Main.Set_Date_MySql(Date_Value, False) & "'" & vbNewLine & _
                    Space(5) & Set_User_Table_Name("", "`t1`") & vbNewLine & _
                    Space(1) & "WHERE `t1`.`" & Clas_Objetos.CO_Column_Id_Ponto_Notavel.Replace("`", "") & "` = " & Id_Notable_Point_Old & vbNewLine & _
                    Space(3) & "AND `t2`.`id` = " & Id_Notable_Point_New & ";"

        ' The string ends in ";" so the caller can join it with the other two statements into one
        ' batch.
        Return _Result

    End Function

#End Region

End Module
