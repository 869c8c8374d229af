' Add_Un_consumer_Dmv writes one movement row for a consumer unit into the
' CO_Table_Un_Consumidor_Dmv table of the Integracao.BD_Falcon database, then calls
' Upd_Un_Consumer_Situation. It first makes a run of single-value reads through
' Get_Value_Field_Table, one per field. These gather the unit's name, zone, book, account and
' dates, its current situation and position with their codes and descriptions, and the labels for
' the region, PAT detail and movement type ids it was given. The Id_Situation argument picks the
' turn-on or turn-off rule, and each rule builds its own INSERT ... SET statement from those
' values. It runs that statement on the shared Adodb_Connection, then passes a target situation
' and position to Upd_Un_Consumer_Situation, whose Boolean becomes the result. Any exception is
' shown in a message box and turns the result into False.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query

#Region "PROCEDIMENTOS DE INCLUSÃO ( INSERT )"

    ''' <summary>
    ''' Id_Situation is a string compared against the rule constants, not a numeric id. Old and new
    ''' values must both be supplied for region and PAT detail: turn-on writes Id_Region and
    ''' Id_Pat_Det, while turn-off writes Id_Region_Old and Id_Pat_Det_Old. Optional ids default to
    ''' 0, and any id that is 0 or less is written as SQL NULL. Deactive matters only in the
    ''' turn-off branch.
    ''' </summary>
    Public Function Add_Un_consumer_Dmv(ByVal Id_Un_Consumer As Double, _
                                        ByVal Date_Moviment As Date, _
                                        ByVal Id_Situation As String, _
                                        ByVal Id_Type_Unc_Movement As Long, _
                                        ByVal Deactive As Boolean, _
                                        ByVal Id_Region As Double, _
                                        ByVal Id_Region_Old As Double, _
                                        Optional ByVal Observation As String = Nothing, _
                                        Optional ByVal Id_Sequencia_Os As Double = 0, _
                                        Optional ByVal Id_Protocolo As Double = 0, _
                                        Optional ByVal Id_Sub_Protocolo As Integer = 0, _
                                        Optional ByVal Id_Pat As Double = 0, _
                                        Optional ByVal Id_Pat_Det As Double = 0, _
                                        Optional ByVal Id_Pat_Det_Old As Double = 0, _
                                        Optional ByVal Id_Laudo_Almox As Double = 0, _
                                        Optional ByVal Ds_Laudo_Almox As String = "", _
                                        Optional ByVal Id_Saida_Almox As Double = 0, _
                                        Optional ByVal Ds_Saida_Almox As String = "") As Boolean

        ' Starts as True, so when Id_Situation matches neither rule nothing is inserted or updated
        ' and the function still returns True.
        Dim Ok_Mensage As Boolean = True
        ' Holds the INSERT text built by whichever Select Case branch runs; it stays empty when no
        ' branch matches.
        Dim mySQL As String = String.Empty

        ' These values are read from CO_View_Un_Consumidor before anything is written. The new row
        ' therefore keeps the unit's name, codes and situation as they were before
        ' Upd_Un_Consumer_Situation is called.
        Dim Name_Un_Consumer As String = String.Empty
        Dim Id_Situation_Un_Consumer As Double = 0
        Dim Sg_Situation_Un_Consumer As String = String.Empty
        Dim Ds_Situation_Un_Consumer As String = String.Empty
        Dim Id_Position_Un_Consumer As Double = 0
        Dim Sg_Position_Un_Consumer As String = String.Empty
        Dim Ds_Position_Un_Consumer As String = String.Empty
        Dim Zone As String = String.Empty
        Dim Book As String = String.Empty
        Dim Account As String = String.Empty
        ' A Date initialised to Nothing is 1/1/0001. A date left at that value fails the later
        ' 1900 test, so its column is left out of the INSERT rather than written.
        Dim Date_Connection As Date = Nothing
        Dim Date_Disconnection As Date = Nothing
        Dim Date_Deactivation As Date = Nothing

        ' Labels for both the new and the old region are always looked up, whichever branch runs,
        ' but each INSERT writes only one of the two pairs.
        Dim Sg_Region As String = String.Empty
        Dim Ds_Region As String = String.Empty
        Dim Sg_Region_Old As String = String.Empty
        Dim Ds_Region_Old As String = String.Empty
        ' Labels for the DMV situation type. They come from Id_Type_Movement_Situation_Include
        ' rather than from a parameter, so both branches record the same situation type.
        Dim Sg_Movement_Situation As String = String.Empty
        Dim Ds_Movement_Situation As String = String.Empty
        ' The three _Bd_Vida fields describe Id_Pat_Det and are written only by the turn-on
        ' INSERT; the _Old set describes Id_Pat_Det_Old and is written only by turn-off.
        Dim Ds_Model_Ordem_Bd_Vida As String = String.Empty
        Dim Cod_Ordem_Bd_Vida As String = String.Empty
        Dim Sub_Ordem_Bd_Vida As String = String.Empty
        Dim Ds_Model_Ordem_Bd_Vida_Old As String = String.Empty
        Dim Cod_Ordem_Bd_Vida_Old As String = String.Empty
        Dim Sub_Ordem_Bd_Vida_Old As String = String.Empty
        ' Stays empty unless Id_Pat is positive, because the PAT lookups are skipped otherwise.
        Dim Ds_Pat As String = String.Empty
        ' Code and description of the movement type given by Id_Type_Unc_Movement. Its id is
        ' written unconditionally, even when it is 0.
        Dim Sg_Type_Unc_Movement As String = String.Empty
        Dim Ds_Type_Unc_Movement As String = String.Empty

        ' Every lookup, the INSERT and the situation update share this one Try. A failure at any
        ' step skips the remaining steps and ends in the Catch, which returns False.
        Try

            '' ------------------------------------------------------------------------
            ''VARIÁVEIS: RECEBER O CÓDIGO E A DESCRIÇÃO DAS VARIÁVEIS DE SITUAÇÃO, POSIÇÃO, ÚLTIMA LIGAÇÃO E ÚLTIMA LEITURA DO CLIENTE, PREPARANDO PARA O FECHAMENTO DO CICLO DE LIGAÇÃO DO CLIENTE
            '' ------------------------------------------------------------------------
            Id_Situation_Un_Consumer = CDbl(Get_Value_Field_Table(CO_Column_Id_Situacao_Un_Consumidor, CO_View_Un_Consumidor, "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False))

            ' The situation id just read from the view becomes the key into the situation table.
            ' If that read came back as 0, these label lookups run with `id` = 0.
            Sg_Situation_Un_Consumer = Get_Value_Field_Table("`sigla`", CO_Table_Situacao_Un_Consumidor, _
                                                             "`id` = " & Id_Situation_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            Ds_Situation_Un_Consumer = Get_Value_Field_Table("`descricao`", CO_Table_Situacao_Un_Consumidor, _
                                                             "`id` = " & Id_Situation_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            ' Same two-step pattern as the situation: the position id comes from the unit's view
            ' row, then its code and description come from the position table.
            Id_Position_Un_Consumer = CDbl(Get_Value_Field_Table(CO_Column_Id_Posicao_Un_Consumidor, CO_View_Un_Consumidor, "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False))

            Sg_Position_Un_Consumer = Get_Value_Field_Table("`sigla`", CO_Table_Posicao_Un_Consumidor, _
                                                            "`id` = " & Id_Position_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            Ds_Position_Un_Consumer = Get_Value_Field_Table("`descricao`", CO_Table_Posicao_Un_Consumidor, _
                                                            "`id` = " & Id_Position_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            ' The three date reads pass Nothing as the fourth argument where the text reads pass
            ' an empty string, and CDate converts whatever comes back.
            Date_Connection = CDate(Get_Value_Field_Table("`dt_conexao`", CO_View_Un_Consumidor, "`id` = " & Id_Un_Consumer, Nothing, Integracao.BD_Falcon, False, False))

            Date_Disconnection = CDate(Get_Value_Field_Table("`dt_desligamento`", CO_View_Un_Consumidor, "`id` = " & Id_Un_Consumer, Nothing, Integracao.BD_Falcon, False, False))

            Date_Deactivation = CDate(Get_Value_Field_Table("`dt_desativacao`", CO_View_Un_Consumidor, "`id` = " & Id_Un_Consumer, Nothing, Integracao.BD_Falcon, False, False))

            ' The WHERE text is built by plain concatenation of the numeric id. For example,
            ' Id_Un_Consumer 1234 gives "`id` = 1234".
            Name_Un_Consumer = Get_Value_Field_Table("`descricao`", CO_View_Un_Consumidor, _
                                                       "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            Zone = Get_Value_Field_Table("`zona`", CO_View_Un_Consumidor, _
                                          "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            Book = Get_Value_Field_Table("`livro`", CO_View_Un_Consumidor, _
                                          "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            ' Zone, book and account are also concatenated later into the `zlc` column. For
            ' example, "01", "002" and "0003" give "010020003".
            Account = Get_Value_Field_Table("`conta`", CO_View_Un_Consumidor, _
                                             "`id` = " & Id_Un_Consumer, "", Integracao.BD_Falcon, False, False)

            ' Region labels are read even when Id_Region is 0, in which case the INSERT still
            ' writes NULL for `id_regiao`.
            Sg_Region = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, _
                                               "`id` = " & Id_Region, "", Integracao.BD_Falcon, False, False)

            Ds_Region = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, _
                                              "`id` = " & Id_Region, "", Integracao.BD_Falcon, False, False)

            ' Region labels for the old region id; only the turn-off INSERT uses them.
            Sg_Region_Old = Get_Value_Field_Table("`sigla`", CO_Table_Regiao, _
                                               "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon, False, False)

            Ds_Region_Old = Get_Value_Field_Table("`descricao`", CO_Table_Regiao, _
                                              "`id` = " & Id_Region_Old, "", Integracao.BD_Falcon, False, False)

            ' Both lookups key on Id_Type_Movement_Situation_Include, and the same value is tested
            ' against 0 when the INSERT decides between the id and NULL.
            Sg_Movement_Situation = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Situacao_Dmv, _
                                                          "`id` = " & Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon, False, False)

            Ds_Movement_Situation = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Situacao_Dmv, _
                                                          "`id` = " & Id_Type_Movement_Situation_Include, "", Integracao.BD_Falcon, False, False)

            ' PAT and detail lookups run only when Id_Pat is positive. With Id_Pat at 0, the
            ' detail labels stay empty even if Id_Pat_Det is positive, but `id_pat_det` is still
            ' written from its own test.
            If Id_Pat > 0 Then

                Ds_Pat = Get_Value_Field_Table("`descricao`", CO_Table_Pat, _
                                                     "`id` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                ' The detail row is found by both its own id and Id_Pat, so a detail that belongs
                ' to another PAT yields no labels.
                If Id_Pat_Det > 0 Then

                    ' The detail table name is built by removing backticks from CO_Table_Pat and
                    ' appending "_det". For instance, "`pat`" would become "pat_det".
                    Ds_Model_Ordem_Bd_Vida = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", _
                                                                    "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    Cod_Ordem_Bd_Vida = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", _
                                                                "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    Sub_Ordem_Bd_Vida = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", _
                                                               "`id` = " & Id_Pat_Det & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                End If

                ' The old detail is also matched against the current Id_Pat, so the old and new
                ' details are assumed to belong to the same PAT.
                If Id_Pat_Det_Old > 0 Then

                    Ds_Model_Ordem_Bd_Vida_Old = Get_Value_Field_Table("`modelo_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", _
                                                                  "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    Cod_Ordem_Bd_Vida_Old = Get_Value_Field_Table("`cod_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", _
                                                                    "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                    Sub_Ordem_Bd_Vida_Old = Get_Value_Field_Table("`sub_ordem_bd_vida`", CO_Table_Pat.Replace("`", "") & "_det", _
                                                                   "`id` = " & Id_Pat_Det_Old & " AND `id_pat` = " & Id_Pat, "", Integracao.BD_Falcon, False, False)

                End If

            End If

            ' Looked up unconditionally, unlike the PAT values.
            Sg_Type_Unc_Movement = Get_Value_Field_Table("`sigla`", CO_Table_Tipo_Unc_Movimento, _
                                                 "`id` = " & Id_Type_Unc_Movement, "", Integracao.BD_Falcon, False, False)

            Ds_Type_Unc_Movement = Get_Value_Field_Table("`descricao`", CO_Table_Tipo_Unc_Movimento, _
                                                 "`id` = " & Id_Type_Unc_Movement, "", Integracao.BD_Falcon, False, False)

            ' Only the turn-on and turn-off rule constants are handled. Any other string leaves
            ' mySQL empty and falls through to return the initial True.
            Select Case Id_Situation

                ' Turn-on records the new region and the new PAT detail. It then moves the unit to
                ' Id_Un_Consumer_Situation_Turn_On and Id_Un_Consumer_Position_In_Turn_On.
                Case CO_Rule_Mov_Un_Consumer_Turn_On

                    ' Each nullable id is written through IIf as either its number or the bare
                    ' word NULL. The three date columns are appended only when the date is after
                    ' 1/1/1900, each with its own leading comma, so the SET list stays valid when
                    ' any of them is dropped. The row is stored with `padrao` = 0 and `ativo` = 1,
                    ' and Set_User_Table_Name's output is appended after the last assignment.
                    mySQL = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Consumidor_Dmv.Replace("`", "") & "` " & _
                            "SET  " & _
                                 " `dt_cadastro` = CURRENT_TIMESTAMP(), " & _
                                 "`id_un_consumidor` = " & Id_Un_Consumer & ", " & _
                                 "`ds_un_consumidor` = " & Set_String_MySql_Id(Id_Un_Consumer, Name_Un_Consumer, False) & ", " & _
                                 "`zona` = " & Set_String_MySql_Id(Id_Un_Consumer, Zone, False) & ", " & _
                                 "`livro` = " & Set_String_MySql_Id(Id_Un_Consumer, Book, False) & ", " & _
                                 "`conta` = " & Set_String_MySql_Id(Id_Un_Consumer, Account, False) & ", " & _
                                 "`zlc` = " & Set_String_MySql_Id(Id_Un_Consumer, Zone & Book & Account, False) & ", " & _
                                 "`dt_movimento` = '" & Set_Date_MySql(Date_Moviment, True) & "', " & _
                                 "`id_tipo_unc_movimento` = " & Id_Type_Unc_Movement & ", " & _
                                 "`sg_tipo_unc_movimento` = " & Set_String_MySql_Id(Id_Type_Unc_Movement, Sg_Type_Unc_Movement, True) & ", " & _
                                 "`ds_tipo_unc_movimento` = " & Set_String_MySql_Id(Id_Type_Unc_Movement, Ds_Type_Unc_Movement, True) & ", " & _
                                 "`observacao` = '" & Set_String_MySql(Observation, True) & "', " & _
                                 "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " & _
                                 "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Ds_Pat, False) & ", " & _
                                 "`id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & ", " & _
                                 "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det, Ds_Model_Ordem_Bd_Vida, False) & ", " & _
                                 "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Cod_Ordem_Bd_Vida, False) & ", " & _
                                 "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, Sub_Ordem_Bd_Vida, False) & ", " & _
                                 "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " & _
                                 "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " & _
                                 "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " & _
                                 "`id_regiao` = " & IIf(Id_Region > 0, Id_Region, "NULL") & ", " & _
                                 "`sg_regiao` = " & Set_String_MySql_Id(Id_Region, Sg_Region, True) & ", " & _
                                 "`ds_regiao` = " & Set_String_MySql_Id(Id_Region, Ds_Region, True) & ", " & _
                                 "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " & _
                                 "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Movement_Situation, True) & ", " & _
                                 "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Movement_Situation, True) & ", " & _
                                 "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " & _
                                 "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " & _
                                 "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " & _
                                 "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " & _
                                 "`id_situacao_un_consumidor` = " & IIf(Id_Situation_Un_Consumer > 0, Id_Situation_Un_Consumer, "NULL") & ", " & _
                                 "`sg_situacao_un_consumidor` = " & Set_String_MySql_Id(Id_Situation_Un_Consumer, Sg_Situation_Un_Consumer, True) & ", " & _
                                 "`ds_situacao_un_consumidor` = " & Set_String_MySql_Id(Id_Situation_Un_Consumer, Ds_Situation_Un_Consumer, True) & ", " & _
                                 "`id_posicao_un_consumidor` = " & IIf(Id_Position_Un_Consumer > 0, Id_Position_Un_Consumer, "NULL") & ", " & _
                                 "`sg_posicao_un_consumidor` = " & Set_String_MySql_Id(Id_Position_Un_Consumer, Sg_Position_Un_Consumer, True) & ", " & _
                                 "`ds_posicao_un_consumidor` = " & Set_String_MySql_Id(Id_Position_Un_Consumer, Ds_Position_Un_Consumer, True) & "" & _
                                          IIf(Date_Connection.Date > CDate("01/01/1900"), ", `dt_conexao` = '" & Set_Date_MySql(Date_Connection, True) & "'", "") & _
                                          IIf(Date_Disconnection.Date > CDate("01/01/1900"), ", `dt_desligamento` = '" & Set_Date_MySql(Date_Disconnection, True) & "'", "") & _
                                          IIf(Date_Deactivation.Date > CDate("01/01/1900"), ", `dt_desativacao` = '" & Set_Date_MySql(Date_Deactivation, True) & "'", "") & ", " & _
                                          "`padrao` = 0, " & _
                                          "`ativo` = 1" & _
                            Set_User_Table_Name("", "")

                    '' ------------------------------------------------------------------------
                    '' EXECUTA O COMANDO DO SQL
                    '' ------------------------------------------------------------------------
                    Clas_MySQL.Adodb_Connection.Execute(mySQL)

                    '' ------------------------------------------------------------------------
                    '' COMANDO DE UPDATE DOS DADOS DO UNIDADE CONSUMIDOR
                    '' ------------------------------------------------------------------------
                    Ok_Mensage = Upd_Un_Consumer_Situation(Id_Un_Consumer, Id_Un_Consumer_Situation_Turn_On, _
                                                           Id_Un_Consumer_Position_In_Turn_On, Date_Moviment)

                ' Turn-off records the old region and the old PAT detail instead of the new ones.
                ' The target situation depends on Deactive, and the position becomes
                ' Id_Un_Consumer_Position_In_Turn_Off.
                Case CO_Rule_Mov_Un_Consumer_Turn_Off

                    ' Same column list and NULL/date rules as the turn-on INSERT. Only
                    ' `id_pat_det`, `modelo`, `ordem`, `sub_ordem` and the three region columns
                    ' take their _Old values.
                    mySQL = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Un_Consumidor_Dmv.Replace("`", "") & "` " & _
                            "SET  " & _
                                 " `dt_cadastro` = CURRENT_TIMESTAMP(), " & _
                                 "`id_un_consumidor` = " & Id_Un_Consumer & ", " & _
                                 "`ds_un_consumidor` = " & Set_String_MySql_Id(Id_Un_Consumer, Name_Un_Consumer, False) & ", " & _
                                 "`zona` = " & Set_String_MySql_Id(Id_Un_Consumer, Zone, False) & ", " & _
                                 "`livro` = " & Set_String_MySql_Id(Id_Un_Consumer, Book, False) & ", " & _
                                 "`conta` = " & Set_String_MySql_Id(Id_Un_Consumer, Account, False) & ", " & _
                                 "`zlc` = " & Set_String_MySql_Id(Id_Un_Consumer, Zone & Book & Account, False) & ", " & _
                                 "`dt_movimento` = '" & Set_Date_MySql(Date_Moviment, True) & "', " & _
                                 "`id_tipo_unc_movimento` = " & Id_Type_Unc_Movement & ", " & _
                                 "`sg_tipo_unc_movimento` = " & Set_String_MySql_Id(Id_Type_Unc_Movement, Sg_Type_Unc_Movement, True) & ", " & _
                                 "`ds_tipo_unc_movimento` = " & Set_String_MySql_Id(Id_Type_Unc_Movement, Ds_Type_Unc_Movement, True) & ", " & _
                                 "`observacao` = '" & Set_String_MySql(Observation, True) & "', " & _
                                 "`id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & ", " & _
                                 "`ds_pat` = " & Set_String_MySql_Id(Id_Pat, Ds_Pat, False) & ", " & _
                                 "`id_pat_det` = " & IIf(Id_Pat_Det_Old > 0, Id_Pat_Det_Old, "NULL") & ", " & _
                                 "`modelo` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Ds_Model_Ordem_Bd_Vida_Old, False) & ", " & _
                                 "`ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Cod_Ordem_Bd_Vida_Old, False) & ", " & _
                                 "`sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det_Old, Sub_Ordem_Bd_Vida_Old, False) & ", " & _
                                 "`id_seq_fatd` = " & IIf(Id_Sequencia_Os > 0, Id_Sequencia_Os, "NULL") & ", " & _
                                 "`id_os_fatd` = " & IIf(Id_Protocolo > 0, Id_Protocolo, "NULL") & ", " & _
                                 "`id_sub_os_fatd` = " & IIf(Id_Sub_Protocolo > 0, Id_Sub_Protocolo, "NULL") & ", " & _
                                 "`id_regiao` = " & IIf(Id_Region_Old > 0, Id_Region_Old, "NULL") & ", " & _
                                 "`sg_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Sg_Region_Old, True) & ", " & _
                                 "`ds_regiao` = " & Set_String_MySql_Id(Id_Region_Old, Ds_Region_Old, True) & ", " & _
                                 "`id_tipo_situacao_dmv` = " & IIf(Id_Type_Movement_Situation_Include > 0, Id_Type_Movement_Situation_Include, "NULL") & ", " & _
                                 "`sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Sg_Movement_Situation, True) & ", " & _
                                 "`ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Type_Movement_Situation_Include, Ds_Movement_Situation, True) & ", " & _
                                 "`id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & ", " & _
                                 "`ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, Ds_Laudo_Almox, True) & ", " & _
                                 "`id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & ", " & _
                                 "`ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, Ds_Saida_Almox, True) & ", " & _
                                 "`id_situacao_un_consumidor` = " & IIf(Id_Situation_Un_Consumer > 0, Id_Situation_Un_Consumer, "NULL") & ", " & _
                                 "`sg_situacao_un_consumidor` = " & Set_String_MySql_Id(Id_Situation_Un_Consumer, Sg_Situation_Un_Consumer, True) & ", " & _
                                 "`ds_situacao_un_consumidor` = " & Set_String_MySql_Id(Id_Situation_Un_Consumer, Ds_Situation_Un_Consumer, True) & ", " & _
                                 "`id_posicao_un_consumidor` = " & IIf(Id_Position_Un_Consumer > 0, Id_Position_Un_Consumer, "NULL") & ", " & _
                                 "`sg_posicao_un_consumidor` = " & Set_String_MySql_Id(Id_Position_Un_Consumer, Sg_Position_Un_Consumer, True) & ", " & _
                                 "`ds_posicao_un_consumidor` = " & Set_String_MySql_Id(Id_Position_Un_Consumer, Ds_Position_Un_Consumer, True) & "" & _
                                          IIf(Date_Connection.Date > CDate("01/01/1900"), ", `dt_conexao` = '" & Set_Date_MySql(Date_Connection, True) & "'", "") & _
                                          IIf(Date_Disconnection.Date > CDate("01/01/1900"), ", `dt_desligamento` = '" & Set_Date_MySql(Date_Disconnection, True) & "'", "") & _
                                          IIf(Date_Deactivation.Date > CDate("01/01/1900"), ", `dt_desativacao` = '" & Set_Date_MySql(Date_Deactivation, True) & "'", "") & ", " & _
                                          "`padrao` = 0, " & _
                                          "`ativo` = 1" & _
                            Set_User_Table_Name("", "")

                    '' ------------------------------------------------------------------------
                    '' EXECUTA O COMANDO DO SQL
                    '' ------------------------------------------------------------------------
                    Clas_MySQL.Adodb_Connection.Execute(mySQL)

                    '' ------------------------------------------------------------------------
                    '' COMANDO DE UPDATE DOS DADOS DO UNIDADE CONSUMIDOR
                    '' ------------------------------------------------------------------------
                    Ok_Mensage = Upd_Un_Consumer_Situation(Id_Un_Consumer, _
                                                           CLng(IIf(Deactive, _
                                                                    Id_Un_Consumer_Situation_Disable, _
                                                                    Id_Un_Consumer_Situation_Turn_Off)), _
                                                           Id_Un_Consumer_Position_In_Turn_Off, Date_Moviment)

            End Select

            ' Returns the Boolean from Upd_Un_Consumer_Situation when a rule matched, otherwise
            ' the initial True.
            Return Ok_Mensage
            
        Catch ex As Exception

            '' ------------------------------------------------------------------------
            '' MOSTRA AO USUÁRIO MENSAGEM DO ERRO
            '' ------------------------------------------------------------------------
            If Adodb_Connection.Errors.Count > 0 Then

                '' ------------------------------------------------------------------------
                '' MOSTRA AO USUÁRIO MENSAGEM DO ERRO
                '' ------------------------------------------------------------------------
                MessageBox.Show("Erro: " & _
                                 Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, _
                                 Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

                '' ------------------------------------------------------------------------
                '' DESFAZ A TRANSAÇÃO
                '' ------------------------------------------------------------------------
                Adodb_Connection.Execute("ROLLBACK")

            Else

                ' Reached when the connection's Errors collection is empty. The text comes from
                ' the .NET exception and, unlike the branch above, no ROLLBACK is sent.
                MessageBox.Show("Erro: " & ex.Message, _
                                 Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            ' Both error branches end here, so callers see False after the message box is closed.
            Return False

        End Try

    End Function

#End Region

End Module
