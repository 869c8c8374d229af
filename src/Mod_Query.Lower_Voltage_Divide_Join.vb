' Splits one segment row into two at a given point, and merges two segment rows back into one, all
' by SQL run on the shared Clas_MySQL.Adodb_Connection against the BD_Falcon schema. The split
' reads the segment through its view and the end points' coordinates from the point table. It
' divides the stored length by the ratio of coordinate sums, copies the row and its _dlo and _pat
' companion rows inside one transaction, and rewrites point columns, coordinates, lengths and
' weights on both rows. The merge writes caller-supplied values onto one segment and its _dlo row,
' then flags a second segment as deactivated. Both functions queue jobs through
' Create_Job_Segment_Lower_Voltage only after their writes, and turn any exception into a False
' result.
Imports Falcon_Sup

Partial Public Module Mod_Query

    ''' <summary>
    ''' Função que divide o segmento de baixa tensão em 2
    ''' </summary>
    Public Function Divide_Segmento_Baixa_Tensao(ByVal Id_Segmento_Baixa_Tensao As Double, _
                                                 ByVal New_Id_Ponto_Notavel As Double) As Boolean
        ' Splits segment Id_Segmento_Baixa_Tensao at point New_Id_Ponto_Notavel. The original row
        ' keeps its id and is cut to one part. A copy of it, with its _dlo and _pat rows, becomes
        ' the other part. Returns False when nothing was split.
        Dim Id As Double = 0
        Dim Query As String = String.Empty
        Dim Resultado As New ADODB.Recordset
        Dim f_nox As Double = 0
        Dim f_noy As Double = 0
        Dim s_nox As Double = 0
        Dim s_noy As Double = 0
        Dim id_ponto_notavel_1 As Double = 0
        Dim id_ponto_notavel_2 As Double = 0
        Dim r_nox_1 As Double = 0
        Dim r_noy_1 As Double = 0
        Dim ns1_cord As Double = 0
        Dim r_nox_2 As Double = 0
        Dim r_noy_2 As Double = 0
        Dim ns2_cord As Double = 0
        Dim r_nox_n As Double = 0
        Dim r_noy_n As Double = 0
        Dim n_cord As Double = 0
        Dim sg_ponto_notavel As String = String.Empty
        Dim ds_ponto_notavel As String = String.Empty
        Dim Id_Ponto_Notavel_Origem As Double = 0
        Dim Id_Ponto_Notavel_Destino As Double = 0
        Dim Way As Integer = 0
        Dim Colunas As String = String.Empty
        Dim Colunas_dlo As String = String.Empty
        Dim Colunas_pat As String = String.Empty
        Dim Comprimento_Total_Trecho As Double = 0
        Dim Comprimento_Total As Double = 0
        Dim Comprimento_Total2 As Double = 0
        Dim Comprimento_Total_Trecho_Opcao1 As Double = 0
        Dim Comprimento_Total_Trecho_Opcao2 As Double = 0
        Dim Kg_Total_Condutor_Fase As Double = 0
        Dim Kg_Total_Condutor_Fase2 As Double = 0
        Dim Kg_Total_Condutor_Neutro As Double = 0
        Dim Kg_Total_Condutor_Neutro2 As Double = 0
        Dim u_lado1 As Double = 0
        Dim u_lado2 As Double = 0
        Dim v_raio As Double = 0
        Dim Fator_Comprimento_1 As Double = 0
        Dim Fator_Comprimento_2 As Double = 0
        Dim Id_segmento_condutor As Long = 0
        Dim Qt_Fase As Integer = 0
        Dim Qt_Fio As Integer = 0
        Dim Fator_condutor As Double = 0
        Dim Fator_neutro As Double = 0
        Dim Bu_id_ponto_notavel_1 As String = String.Empty
        Dim Bu_id_ponto_notavel_2 As String = String.Empty
        Dim Bu_id_ponto_notavel_n As String = String.Empty
        ' Set True right after START TRANSACTION and back to False right after COMMIT, so the
        ' Catch issues ROLLBACK only while a transaction is open, and never after the split has
        ' been committed.
        Dim Em_Transacao As Boolean = False
        Try

            ' The column lists come from the live table structure, so each INSERT ... SELECT below
            ' names the same columns in the same order on both sides. The copies depend on the
            ' lists containing the text "id," for the id column, which the Replace calls swap for
            ' a new value.
            Colunas = Mod_Structure_Table.Get_Columns_Name(Clas_Objetos.CO_Table_Segmento_Baixa_Tensao, Clas_Main.Integracao.BD_Falcon)
            ' Backticks are stripped before the suffix is appended, so "_dlo" and "_pat" become
            ' part of the table name rather than landing outside a quoted identifier.
            Colunas_dlo = Mod_Structure_Table.Get_Columns_Name(Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                                                    & "_dlo", Clas_Main.Integracao.BD_Falcon)
            Colunas_pat = Mod_Structure_Table.Get_Columns_Name(Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                                                    & "_pat", Clas_Main.Integracao.BD_Falcon)


            ' The new point's r_nox and r_noy become the shared coordinate where the two parts
            ' meet. Their sum is also the new point's position in the length ratio below.
            r_nox_n = Mod_Hand.Get_Value_Field_Table("`r_nox`", Clas_Objetos.CO_Table_Ponto_Notavel _
                                                                    , "`id` = " & New_Id_Ponto_Notavel, 0 _
                                                                    , Clas_Main.Integracao.BD_Falcon, False, False)

            r_noy_n = Mod_Hand.Get_Value_Field_Table("`r_noy`", Clas_Objetos.CO_Table_Ponto_Notavel _
                                                                    , "`id` = " & New_Id_Ponto_Notavel, 0 _
                                                                    , Clas_Main.Integracao.BD_Falcon, False, False)


            ' The new point's sigla and descricao are later written, through Set_String_MySql_Id,
            ' into the sg_ and ds_ point columns of both _dlo rows.
            sg_ponto_notavel = Mod_Hand.Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Ponto_Notavel _
                                                                                               , "`id` = " & New_Id_Ponto_Notavel _
                                                                                               , "", Clas_Main.Integracao.BD_Falcon, False, False)
            ds_ponto_notavel = Mod_Hand.Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Ponto_Notavel _
                                                                                               , "`id` = " & New_Id_Ponto_Notavel _
                                                                                               , "", Clas_Main.Integracao.BD_Falcon, False, False)

            ' The segment is read from the view rather than the table because the fields read
            ' below (qt_fases, qt_fios, coordinates, point ids, x1 to x3) are taken from this
            ' recordset. Identifiers are stripped of backticks and quoted again.
            Query = "SELECT *" _
                  & "   FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`" _
                  & ".`" & Clas_Objetos.CO_View_Segmento_Baixa_Tensao.Replace("`", "") & "`" _
                  & " WHERE `id` = " & Id_Segmento_Baixa_Tensao

            ' When the query fails, or the segment is missing or the recordset is not open,
            ' nothing is written and the function returns False.
            If Clas_MySQL.Query_Consult(Query, Resultado, True, True) Then
                With Resultado
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then

                            Bu_id_ponto_notavel_1 = IIf(IsDBNull(.Fields("x1").Value), _
                                                        "", .Fields("x1").Value)

                            Bu_id_ponto_notavel_2 = IIf(IsDBNull(.Fields("x2").Value), _
                                                        "", .Fields("x2").Value)

                            Bu_id_ponto_notavel_n = IIf(IsDBNull(.Fields("x3").Value), _
                                                        "", .Fields("x3").Value)

                            ' Each field read maps DBNull to 0 or an empty string through IIf. IIf
                            ' evaluates both branches before choosing one, so every field's Value
                            ' is read twice.
                            Id_segmento_condutor = IIf(IsDBNull(.Fields("id_segmento_condutor").Value), 0 _
                                                       , .Fields("id_segmento_condutor").Value)

                            Qt_Fase = IIf(IsDBNull(.Fields("qt_fases").Value), 0 _
                                                      , .Fields("qt_fases").Value)

                            Qt_Fio = IIf(IsDBNull(.Fields("qt_fios").Value), 0 _
                                                      , .Fields("qt_fios").Value)

                            ' Fator_condutor and Fator_neutro are passed here with the conductor
                            ' id, and then feed the phase and neutral weight calculations for both
                            ' parts.
                            Let_Factor_conversion(Id_segmento_condutor, Fator_condutor _
                                                , Fator_neutro)

                            ' The f and s pairs are the segment's two end coordinates. Only the f
                            ' pair is used to decide which stored point sits at which end, and the
                            ' s or f pair is overwritten with the new point on each resulting row.
                            f_nox = IIf(IsDBNull(.Fields("f_nox").Value), 0 _
                                          , .Fields("f_nox").Value)

                            f_noy = IIf(IsDBNull(.Fields("f_noy").Value), 0 _
                                          , .Fields("f_noy").Value)

                            s_nox = IIf(IsDBNull(.Fields("s_nox").Value), 0 _
                                          , .Fields("s_nox").Value)

                            s_noy = IIf(IsDBNull(.Fields("s_noy").Value), 0 _
                                          , .Fields("s_noy").Value)

                            ' vl_comprimento is the single length that is divided between the two
                            ' parts. The totals and weights are recomputed from each part's share
                            ' instead of being split proportionally.
                            Comprimento_Total_Trecho = IIf(IsDBNull(.Fields("vl_comprimento").Value), 0 _
                                                           , .Fields("vl_comprimento").Value)

                            ' The ids of the segment's two end points. Their coordinates are
                            ' looked up in the point table below, not taken from the segment's own
                            ' f and s columns.
                            id_ponto_notavel_1 = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0 _
                                                     , .Fields("id_ponto_notavel_1").Value)

                            id_ponto_notavel_2 = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0 _
                                                     , .Fields("id_ponto_notavel_2").Value)

                            r_nox_1 = Mod_Hand.Get_Value_Field_Table("`r_nox`", Clas_Objetos.CO_Table_Ponto_Notavel _
                                                                      , "`id` = " & id_ponto_notavel_1 _
                                                                      , 0, Clas_Main.Integracao.BD_Falcon, False, False)
                            r_noy_1 = Mod_Hand.Get_Value_Field_Table("`r_noy`", Clas_Objetos.CO_Table_Ponto_Notavel _
                                                                      , "`id` = " & id_ponto_notavel_1 _
                                                                      , 0, Clas_Main.Integracao.BD_Falcon, False, False)
                            r_nox_2 = Mod_Hand.Get_Value_Field_Table("`r_nox`", Clas_Objetos.CO_Table_Ponto_Notavel _
                                                                      , "`id` = " & id_ponto_notavel_2 _
                                                                      , 0, Clas_Main.Integracao.BD_Falcon, False, False)
                            r_noy_2 = Mod_Hand.Get_Value_Field_Table("`r_noy`", Clas_Objetos.CO_Table_Ponto_Notavel _
                                                                      , "`id` = " & id_ponto_notavel_2 _
                                                                      , 0, Clas_Main.Integracao.BD_Falcon, False, False)


                            ' Each point is reduced to one number, the sum of its two coordinates,
                            ' and the differences between these sums stand in for distances along
                            ' the segment.
                            ns1_cord = r_nox_1 + r_noy_1
                            ns2_cord = r_nox_2 + r_noy_2
                            n_cord = r_nox_n + r_noy_n

                            ' u_lado1 is the gap between the two end sums, u_lado2 the gap from
                            ' point 1 to the new point, and v_raio the gap from point 2 to the new
                            ' point. Each gap is taken as an absolute value.
                            u_lado1 = IIf(ns1_cord > ns2_cord, ns1_cord - ns2_cord, ns2_cord - ns1_cord)
                            u_lado2 = IIf(ns1_cord > n_cord, ns1_cord - n_cord, n_cord - ns1_cord)
                            v_raio = IIf(ns2_cord > n_cord, ns2_cord - n_cord, n_cord - ns2_cord)

                            ' The share of the original length for each part. Example: sums 10
                            ' (point 1), 60 (point 2) and 30 (new point) give 50, 20 and 30, so
                            ' the ratios are 0.4 and 0.6. The two ratios add to 1 only when the
                            ' new point's sum lies between the two end sums. If both ends have the
                            ' same sum, u_lado1 is 0 and the function returns False before anything
                            ' is written.
                            If u_lado1 = 0 Then Return False
                            Fator_Comprimento_1 = u_lado2 / u_lado1
                            Fator_Comprimento_2 = v_raio / u_lado1

                            ' Comprimento_Total is the part between point 1 and the new point, and
                            ' Comprimento_Total2 the part between point 2 and the new point. Each
                            ' is rounded to 2 decimals on its own. With a length of 125 and ratios
                            ' of 0.4 and 0.6 they are 50 and 75.
                            Comprimento_Total = Comprimento_Total_Trecho * Fator_Comprimento_1
                            Comprimento_Total = System.Math.Round(Comprimento_Total, 2)
                            Comprimento_Total2 = Comprimento_Total_Trecho * Fator_Comprimento_2
                            Comprimento_Total2 = System.Math.Round(Comprimento_Total2, 2)

                            ' Get_Total_Length turns each part's length into the value later
                            ' written as vl_total_comprimento, using the conductor, the wire count
                            ' and the phase count read from the view.
                            Comprimento_Total_Trecho_Opcao1 = _
                                Clas_Objetos.Get_Total_Length(Id_segmento_condutor, Qt_Fio, Qt_Fase, Comprimento_Total)
                            Comprimento_Total_Trecho_Opcao2 = _
                                Clas_Objetos.Get_Total_Length(Id_segmento_condutor, Qt_Fio, Qt_Fase, Comprimento_Total2)

                            ' The phase weight for each part is computed from that part's rounded
                            ' length. It is written as vl_total_kg_fase on whichever row ends up
                            ' spanning that part.
                            Kg_Total_Condutor_Fase = _
                                Clas_Objetos.Get_Kilo_Conductor_Phase(Id_segmento_condutor, Qt_Fase _
                                                                      , Fator_condutor, Comprimento_Total)
                            Kg_Total_Condutor_Fase2 = _
                                Clas_Objetos.Get_Kilo_Conductor_Phase(Id_segmento_condutor, Qt_Fase _
                                                                      , Fator_condutor, Comprimento_Total2)

                            ' The neutral weight for each part depends only on the conductor, the
                            ' neutral factor and that part's length. It becomes
                            ' vl_total_kg_neutro.
                            Kg_Total_Condutor_Neutro = _
                                Clas_Objetos.Get_Kilo_Conductor_Neutral(Id_segmento_condutor, Fator_neutro _
                                                                        , Comprimento_Total)
                            Kg_Total_Condutor_Neutro2 = _
                                 Clas_Objetos.Get_Kilo_Conductor_Neutral(Id_segmento_condutor, Fator_neutro _
                                                                         , Comprimento_Total2)


                            ' Finds which stored point sits at the segment's f end by exact
                            ' coordinate match. This decides which point column each part replaces
                            ' with the new point. If neither point matches, Way stays 0 and
                            ' the Else branches below act as for 2.
                            If f_nox = r_nox_1 _
                            AndAlso f_noy = r_noy_1 Then

                                Id_Ponto_Notavel_Origem = id_ponto_notavel_1
                                Id_Ponto_Notavel_Destino = id_ponto_notavel_2
                                Way = 1
                            ElseIf f_nox = r_nox_2 _
                            AndAlso f_noy = r_noy_2 Then

                                Id_Ponto_Notavel_Origem = id_ponto_notavel_2
                                Id_Ponto_Notavel_Destino = id_ponto_notavel_1
                                Way = 2
                            End If

                            ' The original row is copied with 0 selected in place of its id, so
                            ' MySQL's AUTO_INCREMENT assigns a fresh id to the copy, which
                            ' Get_Last_Insert_ID then reads. Every other column, including the
                            ' coordinates and lengths, starts equal to the original's values.
                            Query = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                  & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                  & "` ( " & Colunas & ") (SELECT " _
                                  & Colunas.Replace("id,", "0 id,") _
                                  & "   FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                  & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                  & "`  WHERE `id` = " & Id_Segmento_Baixa_Tensao & ")"
                            ' The transaction starts only after every read and calculation is
                            ' done, so an early False return never leaves a transaction open.
                            Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")
                            Em_Transacao = True
                            Clas_MySQL.Adodb_Connection.Execute(Query)

                            ' The new id is read straight after the INSERT, before any other
                            ' insert could change the last insert id. If it is 0, the companion
                            ' rows are not copied, but the UPDATEs below still run and target id
                            ' 0.
                            Id = Mod_Hand.Get_Last_Insert_ID(Clas_Objetos.CO_Table_Segmento_Baixa_Tensao, "")

                            If Id > 0 Then

                                ' The _dlo companion row is copied with the literal new id in
                                ' place of its id, so the copy shares its key with the new segment
                                ' row. The _pat copy that follows works the same way.
                                Query = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                  & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                  & "_dlo` ( " & Colunas_dlo & ") (SELECT " _
                                  & Colunas_dlo.Replace("id,", Id & " id,") _
                                  & "   FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                  & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                  & "_dlo`  WHERE `id` = " & Id_Segmento_Baixa_Tensao & ")"
                                Clas_MySQL.Adodb_Connection.Execute(Query)

                                Query = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                  & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                  & "_pat` ( " & Colunas_pat & ") (SELECT " _
                                  & Colunas_pat.Replace("id,", Id & " id,") _
                                  & "   FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                  & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                  & "_pat`  WHERE `id` = " & Id_Segmento_Baixa_Tensao & ")"
                                Clas_MySQL.Adodb_Connection.Execute(Query)

                            End If

                            ' The copy keeps the point found at the f end and replaces the other
                            ' point with the new point. For Way 1 it keeps point 1 and sets point
                            ' 2 to the new point. For Way 2, or when no point matched, it keeps
                            ' point 2 and sets point 1 to the new point.
                            Query = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                  & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                  & "_dlo` SET "
                            If Way = 1 Then
                                Query = Query _
                                   & "  `id_ponto_notavel_2` = " & New_Id_Ponto_Notavel _
                                   & ", `sg_ponto_notavel_2` = " _
                                   & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel _
                                                                   , sg_ponto_notavel, True) _
                                   & ", `ds_ponto_notavel_2` = " _
                                   & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel _
                                                                   , ds_ponto_notavel, True)
                            Else
                                Query = Query _
                                   & "  `id_ponto_notavel_1` = " & New_Id_Ponto_Notavel _
                                   & ", `sg_ponto_notavel_1` = " _
                                   & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel _
                                                                   , sg_ponto_notavel, True) _
                                   & ", `ds_ponto_notavel_1` = " _
                                   & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel _
                                                                   , ds_ponto_notavel, True)

                            End If
                            ' This UPDATE targets the copy, so it must run after the _dlo INSERT
                            ' above has created the copy's companion row.
                            Query = Query _
                                & " WHERE `id` = " & Id
                            Clas_MySQL.Adodb_Connection.Execute(Query)

                            ' The copy starts at the new point (s coordinates) and takes the
                            ' length of the part it spans, between the new point and the point
                            ' kept at its other end.
                            Query = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                    & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                    & "` SET " _
                                    & "  `s_nox` = " & Clas_Main.Set_Double_MySql(r_nox_n) _
                                    & ", `s_noy` = " & Clas_Main.Set_Double_MySql(r_noy_n) _
                                    & ", `vl_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Comprimento_Total, Comprimento_Total2)) _
                                    & ", `vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Comprimento_Total_Trecho_Opcao1, Comprimento_Total_Trecho_Opcao2)) _
                                    & ", `vl_total_kg_fase` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Kg_Total_Condutor_Fase, Kg_Total_Condutor_Fase2)) _
                                    & ", `vl_total_kg_neutro` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Kg_Total_Condutor_Neutro, Kg_Total_Condutor_Neutro2)) _
                                    & " WHERE `id` = " & Id
                            Clas_MySQL.Adodb_Connection.Execute(Query)

                            ' The original's _dlo row gets the opposite replacement to the copy.
                            ' For Way 1 its point 1 becomes the new point, so it keeps point 2.
                            ' Otherwise its point 2 becomes the new point, so it keeps point 1.
                            Query = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                  & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                  & "_dlo` SET "
                            If Way = 1 Then
                                Query = Query _
                                   & "  `id_ponto_notavel_1` = " & New_Id_Ponto_Notavel _
                                   & ", `sg_ponto_notavel_1` = " _
                                   & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel _
                                                                   , sg_ponto_notavel, True) _
                                   & ", `ds_ponto_notavel_1` = " _
                                   & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel _
                                                                   , ds_ponto_notavel, True)
                            Else
                                Query = Query _
                                   & "  `id_ponto_notavel_2` = " & New_Id_Ponto_Notavel _
                                   & ", `sg_ponto_notavel_2` = " _
                                   & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel _
                                                                   , sg_ponto_notavel, True) _
                                   & ", `ds_ponto_notavel_2` = " _
                                   & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel _
                                                                   , ds_ponto_notavel, True)

                            End If
                            Query = Query _
                                & " WHERE `id` = " & Id_Segmento_Baixa_Tensao
                            Clas_MySQL.Adodb_Connection.Execute(Query)

                            ' The original now ends at the new point (f coordinates) and takes the
                            ' length of the part it spans, between the new point and the point
                            ' kept at its other end.
                            Query = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                                    & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                                    & "` SET " _
                                    & "  `f_nox` = " & Clas_Main.Set_Double_MySql(r_nox_n) _
                                    & ", `f_noy` = " & Clas_Main.Set_Double_MySql(r_noy_n) _
                                    & ", `vl_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Comprimento_Total2, Comprimento_Total)) _
                                    & ", `vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Comprimento_Total_Trecho_Opcao2, Comprimento_Total_Trecho_Opcao1)) _
                                    & ", `vl_total_kg_fase` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Kg_Total_Condutor_Fase2, Kg_Total_Condutor_Fase)) _
                                    & ", `vl_total_kg_neutro` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Kg_Total_Condutor_Neutro2, Kg_Total_Condutor_Neutro)) _
                                    & " WHERE `id` = " & Id_Segmento_Baixa_Tensao
                            Clas_MySQL.Adodb_Connection.Execute(Query)
                            ' All inserts and updates of the split become visible together here.
                            ' An exception before this point reaches the Catch while Em_Transacao
                            ' is still True.
                            Clas_MySQL.Adodb_Connection.Execute("COMMIT")
                            Em_Transacao = False

                            ' The jobs are queued only after the commit, as CREATE EVENT would
                            ' commit the open transaction.
                            If Id > 0 Then
                                ' The copy is queued as "New" and the original as "Old". If job
                                ' creation throws, the Catch returns False even though the split
                                ' is already committed, and no ROLLBACK is issued because
                                ' Em_Transacao was reset.
                                Create_Job_Segment_Lower_Voltage(Id, "New")
                            End If
                            If (Id_Segmento_Baixa_Tensao > 0) Then
                                Create_Job_Segment_Lower_Voltage(Id_Segmento_Baixa_Tensao, "Old")
                            End If

                            Return True

                        End If
                        ' This is reached only when the view returned no row for the id. The
                        ' Finally block checks the state again, so closing here and there does not
                        ' conflict.
                        .Close()
                    End If
                End With
            End If

            ' Reached when the query fails, the recordset is not open, or the segment was not
            ' found. No write was attempted in any of these cases.
            Return False

        Catch ex As Exception
            ' ROLLBACK undoes the copy and the updates made so far. A failure during the reads,
            ' before START TRANSACTION, skips this and simply returns False.
            If Em_Transacao Then
                Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
            End If
            Return False
        Finally
            ' The successful path returns from inside the With block without calling Close, so the
            ' recordset is closed here instead.
            If Resultado.State = ADODB.ObjectStateEnum.adStateOpen Then Resultado.Close()
        End Try

    End Function

    ''' <summary>
    ''' Writes caller-computed end points, coordinates, lengths and weights onto one segment and its
    ''' _dlo row, then deactivates a second segment. No transaction wraps the two UPDATEs, so if the
    ''' second fails the first stays applied. The input values are written as given, with no checks
    ''' against the point table.
    ''' </summary>
    Public Function Join_Segment_Lower_Voltage(ByVal Id_Segment_Lower_Voltage As Double, ByVal Id_Notable_Point_1 As Double, ByVal S_Nox As Double,
    ByVal S_Noy As Double, ByVal Id_Notable_Point_2 As Double,
    ByVal F_Nox As Double, ByVal F_Noy As Double, ByVal Id_Segment_Lower_Voltage_Deative As Double,
    ByVal Vl_Length As Double, ByVal Vl_Total_Length As Double, ByVal Vl_Extra_Length As Double,
    ByVal Vl_Total_Phase As Double, ByVal Vl_Total_Neutral As Double) As Boolean
        Dim Query As String = String.Empty
        ' Holds the deactivated situation id taken from Mod_Business_Rules, together with that
        ' situation's sigla and descricao read from the situation table.
        Dim Id_Situacao_Segmento_Media_Tensao_Desativado As Double = 0
        Dim sg_id_Situacao_Segmento_Media_Tensao_Desativado As String = String.Empty
        Dim ds_id_Situacao_Segmento_Media_Tensao_Desativado As String = String.Empty
        Try
            Id_Situacao_Segmento_Media_Tensao_Desativado = Mod_Business_Rules.Id_Segment_Lower_Voltage_Situation_Deactive

            sg_id_Situacao_Segmento_Media_Tensao_Desativado = Mod_Hand.Get_Value_Field_Table("`" & "sigla" & "`", Clas_Objetos.CO_Table_Situacao_Segmento_Baixa_Tensao, "`id` = " & Id_Situacao_Segmento_Media_Tensao_Desativado, "", Clas_Main.Integracao.BD_Falcon, False, True)
            ds_id_Situacao_Segmento_Media_Tensao_Desativado = Mod_Hand.Get_Value_Field_Table("`" & "descricao" & "`", Clas_Objetos.CO_Table_Situacao_Segmento_Baixa_Tensao, "`id` = " & Id_Situacao_Segmento_Media_Tensao_Desativado, "", Clas_Main.Integracao.BD_Falcon, False, True)

            ' This multi-table UPDATE joins the segment row t1 to its _dlo row t2 by id, so
            ' coordinates and lengths change on t1 and point ids change on t2 in one statement.
            ' MySQL runs it as an inner join, so if the _dlo row is missing nothing is updated.
            ' Only the point id columns of t2 are set, not their sg_ or ds_ columns.
            Query = _
                "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                & "` `t1`, " & vbNewLine _
                & "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                & "_dlo` `t2` SET " & vbNewLine _
                & "  `t2`.`id_ponto_notavel_1` = " & Id_Notable_Point_1 & vbNewLine _
                & ", `t1`.`s_nox` = " & Clas_Main.Set_Double_MySql(S_Nox) & vbNewLine _
                & ", `t1`.`s_noy` = " & Clas_Main.Set_Double_MySql(S_Noy) & vbNewLine _
                & ", `t2`.`id_ponto_notavel_2` = " & Id_Notable_Point_2 & vbNewLine _
                & ", `t1`.`f_nox` = " & Clas_Main.Set_Double_MySql(F_Nox) & vbNewLine _
                & ", `t1`.`f_noy` = " & Clas_Main.Set_Double_MySql(F_Noy) & vbNewLine _
                & ", `t1`.`vl_comprimento` = " & Clas_Main.Set_Double_MySql(Vl_Length) & vbNewLine _
                & ", `t1`.`vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(Vl_Total_Length) & vbNewLine _
                & ", `t1`.`vl_comprimento_extra` = " & Clas_Main.Set_Double_MySql(Vl_Extra_Length) & vbNewLine _
                & ", `t1`.`vl_total_kg_fase` = " & Clas_Main.Set_Double_MySql(Vl_Total_Phase) & vbNewLine _
                & ", `t1`.`vl_total_kg_neutro` = " & Clas_Main.Set_Double_MySql(Vl_Total_Neutral) & vbNewLine _
                & " WHERE `t1`.`id` = " & Id_Segment_Lower_Voltage & vbNewLine _
                & " AND `t2`.`id` = `t1`.`id`"

            Clas_MySQL.Adodb_Connection.Execute(Query)

            ' The second segment is kept and only flagged: ativo becomes 0 and its situation
            ' columns take the deactivated situation. The sg_ and ds_ column names are derived
            ' from the situation id column by replacing "id_", so a column named id_x yields sg_x
            ' and ds_x.
            Query = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") _
                        & "`.`" & Clas_Objetos.CO_Table_Segmento_Baixa_Tensao.Replace("`", "") _
                        & "` SET " & vbNewLine _
                        & "  `ativo` = 0" & vbNewLine _
                        & ", `" & Clas_Objetos.CO_Column_Id_Situacao_Segmento_Baixa_Tensao.Replace("`", "") _
                        & "` = " & Id_Situacao_Segmento_Media_Tensao_Desativado & vbNewLine _
                        & ", `" & Clas_Objetos.CO_Column_Id_Situacao_Segmento_Baixa_Tensao.Replace("`", "").Replace("id_", "sg_") _
                        & "` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Segmento_Media_Tensao_Desativado, sg_id_Situacao_Segmento_Media_Tensao_Desativado, True) & vbNewLine _
                        & ", `" & Clas_Objetos.CO_Column_Id_Situacao_Segmento_Baixa_Tensao.Replace("`", "").Replace("id_", "ds_") _
                        & "` = " & Clas_Main.Set_String_MySql_Id(Id_Situacao_Segmento_Media_Tensao_Desativado, ds_id_Situacao_Segmento_Media_Tensao_Desativado, True) & vbNewLine _
                        & " WHERE `id` = " & Id_Segment_Lower_Voltage_Deative

            Clas_MySQL.Adodb_Connection.Execute(Query)

            ' The kept segment is queued with the "_active" label and the deactivated one with
            ' "_deactive". This happens only after both UPDATEs have run without throwing.
            Create_Job_Segment_Lower_Voltage(Id_Segment_Lower_Voltage, "_active")
            Create_Job_Segment_Lower_Voltage(Id_Segment_Lower_Voltage_Deative, "_deactive")

            ' True means both statements ran without an exception, not that any row matched. An id
            ' that matches no row still returns True.
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

End Module
