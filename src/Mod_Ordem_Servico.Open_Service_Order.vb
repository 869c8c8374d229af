' Opens a new service order in the database from the values typed into a form's controls.
' Abre_Ordem_Servico turns each control's normalized name into a column name and reads a value
' from the control. It builds up to three INSERT statements as strings: the order row, its first
' status-history row and an optional reference-point row. It then runs them in one transaction on
' the shared ADODB connection. The new order's id links the two dependent rows to it, so the order
' row must be inserted first. The id is handed back to the caller through the ByRef parameters.
Imports Falcon_Sup


Partial Public Module Mod_Ordem_Servico

#Region "Ordem de Serviço"



#Region "Cadasto"

#Region "Cadastro"

#Region "Grava"
    ''' <summary>
    ''' Returns True after a committed save and False after any exception. pId and pId_Sub are
    ''' outputs only. Their incoming values are never read, and they are written only on the success
    ''' path. pCampos supplies the order's own columns. pCampos_Referencia, when given, supplies a
    ''' separate reference-point row. Passing Nothing skips that insert entirely. Each control is
    ''' matched by its normalized name, not by its position in the array, so the order of the array
    ''' does not affect the SQL produced.
    ''' </summary>
    Public Function Abre_Ordem_Servico(ByRef pId As Double, ByRef pId_Sub As Long, ByVal pCampos() As System.Windows.Forms.Control, Optional ByVal pCampos_Referencia() As System.Windows.Forms.Control = Nothing) As Boolean
        Dim int_Id As Double = 0
        Dim istrSQL As String = ""
        Dim istrSQLOPTotal As String = ""
        Dim istrSQLTotal As String = ""
        Dim str_Tabela = ""
        Dim dt_Max As Date = Nothing

        ' Everything from building the strings to COMMIT sits in this one Try. The sigla and
        ' descricao lookups run while the strings are being built, before START TRANSACTION. A
        ' failing lookup therefore lands in Catch before anything has been inserted.
        Try

            'CRIA A SQL
            istrSQL = "INSERT INTO " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os & " SET "
            ' The creation timestamp comes from the database clock, not the client's. Each later
            ' fragment begins with a comma, so this first pair must stay free of a leading comma.
            istrSQL &= "  `dt_cadastro` = CURRENT_TIMESTAMP(),"
            ' A new order always starts at sub-number 1. The same literal 1 is written to
            ' id_os_sub in the dependent rows and returned through pId_Sub, so all three must
            ' change together.
            istrSQL &= "  `id_sub` = 1"
            ' Only DateTimePicker and TextBox controls contribute columns. TextBoxes count only
            ' when their normalized name matches one of the names tested below. Any other control,
            ' or any unmatched TextBox, is silently ignored.
            For Each objControl As Windows.Forms.Control In pCampos
                'NORMALIZA O NOME DO CONTROLE
                str_Tabela = Normaliza_Campo(objControl.Name.ToString)
                ' The date is formatted by Set_Date_MySql and wrapped in single quotes here. The
                ' column name is the normalized control name used as is.
                If (TypeOf (objControl) Is System.Windows.Forms.DateTimePicker) Then istrSQL &= ",`" & str_Tabela & "` = '" & Clas_Main.Set_Date_MySql(DirectCast(objControl, DateTimePicker).Value, True) & "'"
                ' For lookup-style boxes the text is the id of a row in another table. Three
                ' columns are written per box: id_<name>, sg_<name> and ds_<name>. The sigla and
                ' descricao values are fetched now from the table that Get_Table_Name maps the raw
                ' control name to.
                If (TypeOf (objControl) Is System.Windows.Forms.TextBox) Then

                    ' The name test is case-insensitive through ToLower, but the column names are
                    ' built from str_Tabela with its original casing. Id handling, traced: text
                    ' "7" is numeric and greater than 0, so `id_tipo_servico` = 7. Text "", "abc"
                    ' or "-3" becomes 0 or fails the > 0 test, so the column is written as NULL.
                    ' The sigla and descricao lookups are still issued with that 0 or negative id.
                    If str_Tabela.ToLower = "tipo_servico" Then
                        'ANEXA O QUE ESTA NO TEXTO (ID)
                        istrSQL &= ", `id_" & str_Tabela & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                        'SIGLA
                        istrSQL &= ", `sg_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`sigla`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                        'DESCRICAO
                        istrSQL &= ", `ds_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                    ElseIf str_Tabela.ToLower = "tipo_prazo" Then
                        'ANEXA O QUE ESTA NO TEXTO (ID)
                        istrSQL &= ", `id_" & str_Tabela & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                        'SIGLA
                        istrSQL &= ", `sg_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`sigla`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                        'DESCRICAO
                        istrSQL &= ", `ds_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                    ElseIf Left(str_Tabela.ToLower, 6) = "prazo_" Then

                        ' Any box whose normalized name starts with "prazo_" is stored as a plain
                        ' number under its own name, with no sg_ or ds_ companions. Unlike the id
                        ' columns, non-numeric or empty text is written as 0, not NULL. For
                        ' example, text "15" gives 15 and text "" gives 0.
                        istrSQL &= ", `" & str_Tabela & "` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))

                    End If

                End If


            Next

            'SITUACAO (INCLUIDA)
            istrSQL &= ", `id_tipo_situacao_os` = " & iint_Tipo_Situacao_Os_Incluida


            ' The new order's status id is the iint_Tipo_Situacao_Os_Incluida constant. Its sigla
            ' and descricao, however, are read from the row with the literal id 1. The constant
            ' and the 1 must therefore keep referring to the same status row.
            istrSQL &= ", `sg_tipo_situacao_os` = " & Clas_Main.Set_String_MySql_Id(1, Clas_Main.GetValorCampoTabela("sigla", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Os, "id = 1"))
            istrSQL &= ", `ds_tipo_situacao_os` = " & Clas_Main.Set_String_MySql_Id(1, Clas_Main.GetValorCampoTabela("descricao", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Os, "id = 1"))

            ' The sub-status follows the same pattern: the id comes from
            ' iint_Tipo_Situacao_Sub_Os_Pendente, while its labels come from the row with id 1 of
            ' the sub-status table.
            istrSQL &= ", `id_tipo_situacao_sub_os` = " & iint_Tipo_Situacao_Sub_Os_Pendente
            istrSQL &= ", `sg_tipo_situacao_sub_os` = " & Clas_Main.Set_String_MySql_Id(1, Clas_Main.GetValorCampoTabela("sigla", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Sub_Os, "id = 1"))
            istrSQL &= ", `ds_tipo_situacao_sub_os` = " & Clas_Main.Set_String_MySql_Id(1, Clas_Main.GetValorCampoTabela("descricao", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Sub_Os, "id = 1"))

            ' The project, scheduling, operation and inspection flags all start at 0 on a newly
            ' opened order.
            istrSQL &= ", `projeto` = 0"

            istrSQL &= ", `agendamento` = 0"

            istrSQL &= ", `operacao` = 0"

            istrSQL &= ", `vistoria` = 0"
            ' Whatever Set_User_Table_Name returns is appended as the final fragment of the
            ' order's SET list. The same call closes each of the other two statements.
            istrSQL &= Set_User_Table_Name()


            'CRIA A SQL
            istrSQLOPTotal = "INSERT INTO " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Situacao & " SET "
            ' This statement creates the first status-history entry, recording the initial status
            ' with the current database time in dt_situacao. It is left without id_os here and is
            ' completed only after the order row exists.
            istrSQLOPTotal &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"
            istrSQLOPTotal &= ", `dt_situacao` = CURRENT_TIMESTAMP()"
            ' Mirrors the id_sub = 1 written on the order row, so the history entry refers to the
            ' order's first sub-number.
            istrSQLOPTotal &= ", `id_os_sub` = 1"

            'SITUACAO
            istrSQLOPTotal &= ", `id_tipo_situacao_os` = " & iint_Tipo_Situacao_Os_Incluida
            istrSQLOPTotal &= ", `sg_tipo_situacao_os` = " & Clas_Main.Set_String_MySql_Id(1, Clas_Main.GetValorCampoTabela("sigla", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Os, "id = 1"))
            istrSQLOPTotal &= ", `ds_tipo_situacao_os` = " & Clas_Main.Set_String_MySql_Id(1, Clas_Main.GetValorCampoTabela("descricao", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Os, "id = 1"))

            'SITUACAO SUB
            istrSQLOPTotal &= ", `id_tipo_situacao_sub_os` = " & iint_Tipo_Situacao_Sub_Os_Pendente
            istrSQLOPTotal &= ", `sg_tipo_situacao_sub_os` = " & Clas_Main.Set_String_MySql_Id(1, Clas_Main.GetValorCampoTabela("sigla", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Sub_Os, "id = 1"))
            istrSQLOPTotal &= ", `ds_tipo_situacao_sub_os` = " & Clas_Main.Set_String_MySql_Id(1, Clas_Main.GetValorCampoTabela("descricao", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Tipo_Situacao_Sub_Os, "id = 1"))

            ' The statement is still incomplete at this point. The `id_os` assignment is appended
            ' after the main insert, following this fragment.
            istrSQLOPTotal &= Set_User_Table_Name()

            ' An empty array that is not Nothing still produces a reference-point row containing
            ' only the fixed columns. Only Nothing skips it.
            If Not pCampos_Referencia Is Nothing Then


                'CRIA A SQL
                istrSQLTotal = "INSERT INTO " & Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Os_Ponto_Referencia & " SET "
                istrSQLTotal &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                ' Uses the same sub-number 1 as the order and history rows.
                istrSQLTotal &= ", `id_os_sub` = 1"


                ' Same matching rules as the first loop: only DateTimePicker and recognised
                ' TextBox names produce columns, and everything else is ignored.
                For Each objControl As Windows.Forms.Control In pCampos_Referencia
                    'NORMALIZA O NOME DO CONTROLE
                    str_Tabela = Normaliza_Campo(objControl.Name.ToString)
                    ' Unlike the order's dates, which go through Set_Date_MySql, this date is
                    ' formatted locally with the pattern yyyy-MM-dd HH:mm:ss and wrapped in
                    ' quotes.
                    If (TypeOf (objControl) Is System.Windows.Forms.DateTimePicker) Then istrSQLTotal &= ",`" & str_Tabela & "` = '" & Format(DirectCast(objControl, DateTimePicker).Value, "yyyy-MM-dd HH:mm:ss") & "'"
                    If (TypeOf (objControl) Is System.Windows.Forms.TextBox) Then


                        ' For the address boxes, "cep_" is stripped from the column names, so
                        ' "cep_uf" writes id_uf, sg_uf and ds_uf. The lookups use the BD_Cep_Nss
                        ' database, not BD_Falcon. Only uf fetches a sigla. Cidade, distrito,
                        ' bairro and logradouro write just id_ and ds_. Id 0 or non-numeric text
                        ' gives NULL, as in the order loop.
                        If str_Tabela.ToLower = "cep_uf" Then
                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela.Replace("cep_", "") & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'SIGLA
                            istrSQLTotal &= ", `sg_" & str_Tabela.Replace("cep_", "") & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`sigla`", Clas_Main.Integracao.BD_Cep_Nss & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela.Replace("cep_", "") & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Cep_Nss & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                        ElseIf str_Tabela.ToLower = "cep_cidade" Then
                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela.Replace("cep_", "") & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela.Replace("cep_", "") & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Cep_Nss & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))
                        ElseIf str_Tabela.ToLower = "cep_distrito" Then
                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela.Replace("cep_", "") & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela.Replace("cep_", "") & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Cep_Nss & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))
                        ElseIf str_Tabela.ToLower = "cep_bairro" Then
                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela.Replace("cep_", "") & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela.Replace("cep_", "") & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Cep_Nss & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))
                        ElseIf str_Tabela.ToLower = "cep_logradouro" Then
                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela.Replace("cep_", "") & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela.Replace("cep_", "") & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Cep_Nss & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))
                        ElseIf str_Tabela.ToLower = "complemento_logradouro" Then
                            ' This is the one free-text column. The text is passed through
                            ' Set_String_MySql and quoted here, not converted to a number.
                            istrSQLTotal &= ", `" & str_Tabela & "` = '" & Clas_Main.Set_String_MySql(DirectCast(objControl, TextBox).Text) & "'"
                        ElseIf str_Tabela.ToLower = "f_nox" Then
                            ' Stored as a number under its own name. Non-numeric or empty text
                            ' becomes 0.
                            istrSQLTotal &= ", `" & str_Tabela & "` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))
                        ElseIf str_Tabela.ToLower = "f_noy" Then
                            ' Same numeric rule as the previous branch. The branches that follow
                            ' (regiao, distribuidora, conjunto_eletrico, subestacao, alimentador
                            ' and ponto_notavel) use the id/sg_/ds_ triple with lookups in
                            ' BD_Falcon.
                            istrSQLTotal &= ", `" & str_Tabela & "` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))
                        ElseIf str_Tabela.ToLower = "regiao" Then

                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'SIGLA
                            istrSQLTotal &= ", `sg_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`sigla`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))


                        ElseIf str_Tabela.ToLower = "distribuidora" Then

                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'SIGLA
                            istrSQLTotal &= ", `sg_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`sigla`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))


                        ElseIf str_Tabela.ToLower = "conjunto_eletrico" Then

                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'SIGLA
                            istrSQLTotal &= ", `sg_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`sigla`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                        ElseIf str_Tabela.ToLower = "subestacao" Then

                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'SIGLA
                            istrSQLTotal &= ", `sg_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`sigla`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                        ElseIf str_Tabela.ToLower = "alimentador" Then

                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'SIGLA
                            istrSQLTotal &= ", `sg_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`sigla`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                        ElseIf str_Tabela.ToLower = "ponto_notavel" Then

                            'ANEXA O QUE ESTA NO TEXTO (ID)
                            istrSQLTotal &= ", `id_" & str_Tabela & "` = " & IIf(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0) > 0, Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0))), "NULL")

                            'SIGLA
                            istrSQLTotal &= ", `sg_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`sigla`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                            'DESCRICAO
                            istrSQLTotal &= ", `ds_" & str_Tabela & "` = " & Clas_Main.Set_String_MySql_Id(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0), Clas_Main.GetValorCampoTabela("`descricao`", Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.Get_Table_Name(DirectCast(objControl, System.Windows.Forms.TextBox).Name.ToString), "`id` = " & Clas_Main.Set_Double_MySql(Convert.ToDouble(IIf(IsNumeric(DirectCast(objControl, TextBox).Text), DirectCast(objControl, TextBox).Text, 0)))))

                        End If


                    End If
                Next

                ' This fragment is appended only when a reference row is built. The `id_os` link
                ' is added after it, once the order exists.
                istrSQLTotal &= Set_User_Table_Name()

            End If

            'INICIA A TRANSACAO
            Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")

            'EXECUTA O COMANDO
            Clas_MySQL.Adodb_Connection.Execute(istrSQL)

            ' Reads the order id right after the order INSERT, inside the transaction started just
            ' above. No other insert may run between the two, or the id would belong to the wrong
            ' row. The history and reference inserts depend on this value to point at the new
            ' order.
            int_Id = Get_Last_Insert_ID(Clas_Pad_Pesq.istrTabela_Os, Clas_Main.Integracao.BD_Falcon)

            'PREPARA A SQL E CORRIGE A SUB
            istrSQLOPTotal &= ", `id_os` = " & Clas_Main.Set_Double_MySql(int_Id)

            'EXECUTA O COMANDO
            Clas_MySQL.Adodb_Connection.Execute(istrSQLOPTotal)

            ' Repeats the test made while building the strings. When pCampos_Referencia is
            ' Nothing, istrSQLTotal is still "" and must not be executed.
            If Not pCampos_Referencia Is Nothing Then

                'PREPARA A SQL E CORRIGE A SUB
                istrSQLTotal &= ", `id_os` = " & Clas_Main.Set_Double_MySql(int_Id)

                'EXECUTA O COMANDO
                Clas_MySQL.Adodb_Connection.Execute(istrSQLTotal)

            End If

            'CONFIRMA A TRANSAC
            Clas_MySQL.Adodb_Connection.Execute("COMMIT")

            ' Shown only after COMMIT succeeds. The output parameters are assigned afterwards, so
            ' the caller sees them only once the user has dismissed the message.
            MessageBox.Show("Registro salvo com sucesso.", Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Information)


            ' pId receives the order's generated id. On any failure the method returns before this
            ' line, leaving the caller's variables unchanged.
            pId = int_Id
            pId_Sub = 1

            Return True

        Catch ex As Exception


            ' When the ADODB connection has recorded provider errors, the message shows the
            ' description of the last one in the collection. Otherwise the .NET exception message
            ' is used.
            If Clas_MySQL.Adodb_Connection.Errors.Count > 0 Then

                MessageBox.Show("Erro: " & Clas_MySQL.Adodb_Connection.Errors(Clas_MySQL.Adodb_Connection.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Undoes whichever of the inserts already ran in this transaction, so a failure
                ' never leaves an order row without its history row.
                Clas_MySQL.Adodb_Connection.Execute("ROLLBACK") 'Desfaz as operações

            Else

                MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Same rollback as the provider-error branch. It also runs when the exception came
                ' from building the strings, before START TRANSACTION was executed.
                Clas_MySQL.Adodb_Connection.Execute("ROLLBACK") 'Desfaz as operações

            End If

            ' After rollback the caller gets False. No exception escapes unless the ROLLBACK
            ' itself throws.
            Return False

        End Try

    End Function
#End Region

#End Region
#End Region

#End Region

End Module
