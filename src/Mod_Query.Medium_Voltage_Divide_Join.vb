' Splits one medium-voltage segment in two at a given notable point, and merges two segments back
' into one, keeping the segment table and its _dlo and _pat companion rows in step.
' Divide_Segmento_Media_Tensao reads the segment from its view and shares its length between the
' two parts. It recomputes each part's total length and its phase and neutral weights, copies the
' row and its _dlo and _pat rows under a new id, and rewrites both segments' ends and measures
' inside one transaction. Join_Segment_Medium_Voltage writes caller-computed values onto the
' surviving segment and deactivates the other. Both functions report failure by returning False
' rather than throwing, and both end by queuing follow-up jobs through
' Create_Job_Segment_Medium_Voltage for the segments they changed.
Imports Falcon_Sup

Partial Public Module Mod_Query

#Region "Métodos"


#Region "Segmento_Media_Tensao"

    ''' <summary>
    ''' Divide o segmento de média tensão, no Id informado.
    ''' </summary>
    ''' <param name="Id_Segmento_Media_Tensao">Id do Segmento de Média Tensão</param>
    ''' <param name="New_Id_Ponto_Notavel">Novo Id Ponto Notável</param>
    ''' <returns>True para executado com sucesso.</returns>
    Public Function Divide_Segmento_Media_Tensao(ByVal Id_Segmento_Media_Tensao As Double, ByVal New_Id_Ponto_Notavel As Double) As Boolean

        ' Rst is declared outside the Try so the Finally block can close it on any exit path,
        ' including the Return True and Return False that leave from inside the With block.
        Dim Rst As New ADODB.Recordset
        ' Tells the Catch block whether START TRANSACTION has run without a COMMIT yet, so
        ' ROLLBACK is sent only while a transaction is open; it is False before the row copy and
        ' again after COMMIT.
        Dim In_Transaction As Boolean = False

        Try
            Dim New_Segment_Medium_Voltage As Double = 0.0
            Dim Sql As String = String.Empty
            Dim S_Nox As Double = 0.0
            Dim S_Noy As Double = 0.0
            Dim F_Nox As Double = 0.0
            Dim F_Noy As Double = 0.0

            Dim Id_Notable_Point_1 As Double = 0.0
            Dim Id_Notable_Point_2 As Double = 0.0

            Dim Notable_Point_1_X As Double = 0.0
            Dim Notable_Point_1_Y As Double = 0.0
            Dim Distance_Deg_x_1 As Double = 0.0
            Dim Notable_Point_2_X As Double = 0.0
            Dim Notable_Point_2_Y As Double = 0.0
            Dim Distance_Deg_x_2 As Double = 0.0
            Dim New_Notable_Point_X As Double = 0.0
            Dim New_Notable_Point_Y As Double = 0.0
            Dim Distance_Deg_x_3 As Double = 0.0

            Dim Sg_Notable_Point As String = String.Empty
            Dim Ds_Notable_Point As String = String.Empty

            Dim Ajust_Id_Notable_Point_1 As Double = 0.0
            Dim Ajust_Id_Notable_Point_2 As Double = 0.0
            Dim Way As Integer = 0

            Dim Field_Segment_Medium_Voltage As String = String.Empty
            Dim Field_Segment_Medium_Voltage_Dlo As String = String.Empty
            Dim Field_Segment_Medium_Voltage_Pat As String = String.Empty

            Dim Vl_Length As Double = 0.0

            Dim Ajust_Vl_Length_1 As Double = 0.0
            Dim Ajust_Vl_Length_2 As Double = 0.0

            Dim Vl_Total_Length_1 As Double = 0.0
            Dim Vl_Total_Length_2 As Double = 0.0

            Dim Vl_Total_Kg_Phase_1 As Double = 0.0
            Dim Vl_Total_Kg_Phase_2 As Double = 0.0

            Dim Vl_Total_Kg_Neutral_1 As Double = 0.0
            Dim Vl_Total_Kg_Neutral_2 As Double = 0.0

            Dim Distance_Total As Double = 0.0
            Dim Distance_1 As Double = 0.0
            Dim Distance_2 As Double = 0.0

            Dim F_Vl_Total_Length_1 As Double = 0.0
            Dim F_Vl_Total_Length_2 As Double = 0.0

            Dim Id_Segment_Conductor As Long = 0
            Dim Qt_Phases As Integer = 0
            Dim Qt_Fios As Integer = 0

            Dim Factor_conversion_Phase As Double = 0.0
            Dim Factor_conversion_Neutral As Double = 0.0

            Dim Vl_X1 As String = String.Empty
            Dim Vl_X2 As String = String.Empty
            Dim Vl_X3 As String = String.Empty

            ' Column lists of the segment table and of its _dlo and _pat tables, each used below
            ' as both the INSERT column list and the SELECT list of a row copy. The _dlo and _pat
            ' table names are the table constant without backticks plus the suffix, and each list
            ' is expected to contain the text "id," because that text is swapped for the new key.
            Field_Segment_Medium_Voltage = Mod_Structure_Table.Get_Columns_Name(Clas_Objetos.CO_Table_Segmento_Media_Tensao, Clas_Main.Integracao.BD_Falcon)
            Field_Segment_Medium_Voltage_Dlo = Mod_Structure_Table.Get_Columns_Name(Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo", Clas_Main.Integracao.BD_Falcon)
            Field_Segment_Medium_Voltage_Pat = Mod_Structure_Table.Get_Columns_Name(Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_pat", Clas_Main.Integracao.BD_Falcon)

            ' Carrega os dados do Ponto Notavel
            New_Notable_Point_X = Mod_Hand.Get_Value_Field_Table("`r_nox`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & New_Id_Ponto_Notavel, 0, Clas_Main.Integracao.BD_Falcon, False, False)
            ' The new point's coordinates feed the split proportion and become the new end
            ' coordinates of both segments; its sigla and descricao are written into the _dlo rows
            ' of both.
            New_Notable_Point_Y = Mod_Hand.Get_Value_Field_Table("`r_noy`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & New_Id_Ponto_Notavel, 0, Clas_Main.Integracao.BD_Falcon, False, False)
            Sg_Notable_Point = Mod_Hand.Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & New_Id_Ponto_Notavel, "", Clas_Main.Integracao.BD_Falcon, False, False)
            Ds_Notable_Point = Mod_Hand.Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & New_Id_Ponto_Notavel, "", Clas_Main.Integracao.BD_Falcon, False, False)

            ' Localiza o Start/End do Segmento de Media Tensão
            Sql = "SELECT * " & _
                  "  FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Segmento_Media_Tensao.Replace("`", "") & "`" & _
                  " WHERE `id` = " & Id_Segmento_Media_Tensao

            ' The segment is read from the view before any write, and every value the split needs
            ' is taken from this one row.
            If Clas_MySQL.Query_Consult(Sql, Rst, True, True) Then
                With Rst
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        ' When the segment is not found or the query fails, nothing is written and
                        ' the function returns False.
                        If .RecordCount > 0 Then

                            Vl_X1 = IIf(IsDBNull(.Fields("x1").Value), "", .Fields("x1").Value)
                            Vl_X2 = IIf(IsDBNull(.Fields("x2").Value), "", .Fields("x2").Value)
                            Vl_X3 = IIf(IsDBNull(.Fields("x3").Value), "", .Fields("x3").Value)

                            ' Conductor id, phase count and wire count fall back to 0 when null;
                            ' they select the conversion factors and drive the total-length and
                            ' weight calculations for both parts.
                            Id_Segment_Conductor = IIf(IsDBNull(.Fields("id_segmento_condutor").Value), 0, .Fields("id_segmento_condutor").Value)
                            Qt_Phases = IIf(IsDBNull(.Fields("qt_fases").Value), 0, .Fields("qt_fases").Value)
                            Qt_Fios = IIf(IsDBNull(.Fields("qt_fios").Value), 0, .Fields("qt_fios").Value)

                            ' Carrega o fator de conversão para esta bitola
                            Call Let_Factor_conversion(Id_Segment_Conductor, Factor_conversion_Phase, Factor_conversion_Neutral)

                            ' S_Nox and S_Noy take the row's f_nox and f_noy, and F_Nox and F_Noy
                            ' take its s_nox and s_noy; only S_Nox and S_Noy are used later, in
                            ' the direction test against the end points' coordinates.
                            S_Nox = IIf(IsDBNull(.Fields("f_nox").Value), 0, .Fields("f_nox").Value)
                            S_Noy = IIf(IsDBNull(.Fields("f_noy").Value), 0, .Fields("f_noy").Value)
                            F_Nox = IIf(IsDBNull(.Fields("s_nox").Value), 0, .Fields("s_nox").Value)
                            F_Noy = IIf(IsDBNull(.Fields("s_noy").Value), 0, .Fields("s_noy").Value)
                            ' The segment's stored length before the split; it is the quantity
                            ' shared between the two parts.
                            Vl_Length = IIf(IsDBNull(.Fields("vl_comprimento").Value), 0, .Fields("vl_comprimento").Value)

                            Id_Notable_Point_1 = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0, .Fields("id_ponto_notavel_1").Value)
                            Id_Notable_Point_2 = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0, .Fields("id_ponto_notavel_2").Value)

                            ' The coordinates of both end notable points are fetched from the
                            ' notable point table by id, not from the view, and used for the
                            ' proportion and for the direction test.
                            Notable_Point_1_X = Mod_Hand.Get_Value_Field_Table("`r_nox`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_1, 0, Clas_Main.Integracao.BD_Falcon, False, False)
                            Notable_Point_1_Y = Mod_Hand.Get_Value_Field_Table("`r_noy`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_1, 0, Clas_Main.Integracao.BD_Falcon, False, False)
                            Notable_Point_2_X = Mod_Hand.Get_Value_Field_Table("`r_nox`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_2, 0, Clas_Main.Integracao.BD_Falcon, False, False)
                            Notable_Point_2_Y = Mod_Hand.Get_Value_Field_Table("`r_noy`", Clas_Objetos.CO_Table_Ponto_Notavel, "`id` = " & Id_Notable_Point_2, 0, Clas_Main.Integracao.BD_Falcon, False, False)


                            ' Each point is reduced to one number, x + y. Example: end point 1 at
                            ' (4, 6) sums to 10, end point 2 at (10, 15) sums to 25, and the new
                            ' point at (7, 8) sums to 15.
                            Distance_Deg_x_1 = Notable_Point_1_X + Notable_Point_1_Y
                            Distance_Deg_x_2 = Notable_Point_2_X + Notable_Point_2_Y
                            Distance_Deg_x_3 = New_Notable_Point_X + New_Notable_Point_Y

                            ' Absolute differences of those sums, with IIf choosing the order so
                            ' the smaller is subtracted from the larger: Distance_Total = 25 − 10
                            ' = 15, Distance_1 = 15 − 10 = 5 (end 1 to new point), Distance_2 = 25
                            ' − 15 = 10 (end 2 to new point).
                            Distance_Total = IIf((Distance_Deg_x_1 > Distance_Deg_x_2), Distance_Deg_x_1 - Distance_Deg_x_2, Distance_Deg_x_2 - Distance_Deg_x_1)
                            Distance_1 = IIf((Distance_Deg_x_1 > Distance_Deg_x_3), Distance_Deg_x_1 - Distance_Deg_x_3, Distance_Deg_x_3 - Distance_Deg_x_1)
                            Distance_2 = IIf((Distance_Deg_x_2 > Distance_Deg_x_3), Distance_Deg_x_2 - Distance_Deg_x_3, Distance_Deg_x_3 - Distance_Deg_x_2)

                            ' Each part's share is its difference over the total, 5/15 and 10/15
                            ' in the example. If both end points have equal sums, Distance_Total
                            ' is 0 and the function returns False before writing anything.
                            If Distance_Total = 0 Then Return False
                            ' The two shares add up to 1 only when the new point's sum lies
                            ' between the two end sums. With a new sum of 30 in the example,
                            ' Distance_1 = 20 and Distance_2 = 5, so the parts together get 25/15
                            ' of the length.
                            F_Vl_Total_Length_1 = Distance_1 / Distance_Total
                            F_Vl_Total_Length_2 = Distance_2 / Distance_Total

                            ' Each part's length is rounded to 2 decimals: with Vl_Length 30 the
                            ' parts are 30 × 5/15 = 10 and 30 × 10/15 = 20. Because each part is
                            ' rounded on its own, their sum can differ from Vl_Length by a
                            ' hundredth.
                            Ajust_Vl_Length_1 = Math.Round((Vl_Length * F_Vl_Total_Length_1), 2)
                            Ajust_Vl_Length_2 = Math.Round((Vl_Length * F_Vl_Total_Length_2), 2)
                            ' Comprimento total
                            Vl_Total_Length_1 = Clas_Objetos.Get_Total_Length(Id_Segment_Conductor, Qt_Fios, Qt_Phases, Ajust_Vl_Length_1)
                            ' Total length and the phase and neutral weights are computed for each
                            ' part from its rounded length, the conductor data and the conversion
                            ' factors, so the stored totals of the original row are not reused.
                            Vl_Total_Length_2 = Clas_Objetos.Get_Total_Length(Id_Segment_Conductor, Qt_Fios, Qt_Phases, Ajust_Vl_Length_2)
                            ' Peso da fase
                            Vl_Total_Kg_Phase_1 = Clas_Objetos.Get_Kilo_Conductor_Phase(Id_Segment_Conductor, Qt_Phases, Factor_conversion_Phase, Ajust_Vl_Length_1)
                            Vl_Total_Kg_Phase_2 = Clas_Objetos.Get_Kilo_Conductor_Phase(Id_Segment_Conductor, Qt_Phases, Factor_conversion_Phase, Ajust_Vl_Length_2)
                            ' Peso do neutro
                            Vl_Total_Kg_Neutral_1 = Clas_Objetos.Get_Kilo_Conductor_Neutral(Id_Segment_Conductor, Factor_conversion_Neutral, Ajust_Vl_Length_1)
                            Vl_Total_Kg_Neutral_2 = Clas_Objetos.Get_Kilo_Conductor_Neutral(Id_Segment_Conductor, Factor_conversion_Neutral, Ajust_Vl_Length_2)

                            ' Way records which stored end matches the row's f_nox/f_noy (held in
                            ' S_Nox/S_Noy): 1 for notable point 1 and 2 for notable point 2, using
                            ' exact equality of doubles. If neither end matches, Way stays 0, and
                            ' every later branch then acts as it does for 2.
                            If S_Nox = Notable_Point_1_X AndAlso S_Noy = Notable_Point_1_Y Then

                                Ajust_Id_Notable_Point_1 = Id_Notable_Point_1
                                Ajust_Id_Notable_Point_2 = Id_Notable_Point_2
                                Way = 1

                            ElseIf S_Nox = Notable_Point_2_X AndAlso S_Noy = Notable_Point_2_Y Then

                                ' The mirror of the branch above, with the two ids swapped.
                                Ajust_Id_Notable_Point_1 = Id_Notable_Point_2
                                Ajust_Id_Notable_Point_2 = Id_Notable_Point_1
                                Way = 2

                            End If

                            ' Novo Segmento
                            Sql = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` " & _
                                  "( " & _
                                      Field_Segment_Medium_Voltage & _
                                  ") " & _
                                  "(SELECT " & _
                                      Field_Segment_Medium_Voltage.Replace("id,", "0 id,") & _
                                  "   FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` " & _
                                  " WHERE `id` = " & Id_Segmento_Media_Tensao & _
                                  ")"

                            ' Grava o novo segmento
                            Clas_MySQL.Adodb_Connection.Execute("START TRANSACTION")
                            ' Set right after START TRANSACTION, so an exception from here up to
                            ' COMMIT triggers the ROLLBACK in Catch; the Distance_Total return
                            ' above happens before any write and needs no rollback.
                            In_Transaction = True
                            ' INSERT ... SELECT copies the original row into a new one. The
                            ' literal 0 put in place of id lets the key be generated on insert,
                            ' and Get_Last_Insert_ID reads it back. Every other column, lengths
                            ' and end coordinates included, starts as an exact copy and is
                            ' overwritten below.
                            Clas_MySQL.Adodb_Connection.Execute(Sql)
                            ' Resgata o ultimo Id
                            New_Segment_Medium_Voltage = Mod_Hand.Get_Last_Insert_ID(Clas_Objetos.CO_Table_Segmento_Media_Tensao, "")
                            ' Grava o segmento geometrico do segmento novo
                            If New_Segment_Medium_Voltage > 0.0 Then

                                ' Geometria da Linha
                                Sql = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo` " & _
                                      "( " & _
                                          Field_Segment_Medium_Voltage_Dlo & _
                                      ") " & _
                                      "(SELECT " & _
                                          Field_Segment_Medium_Voltage_Dlo.Replace("id,", New_Segment_Medium_Voltage & " id,") & _
                                      "   FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo` " & _
                                      " WHERE `id` = " & Id_Segmento_Media_Tensao & _
                                      ")"
                                ' Copies the original's _dlo row, with the "id," replacement
                                ' putting the new segment's id in its place, so the UPDATEs below
                                ' can find this row by that id. This copy and the _pat copy run
                                ' only when a positive id came back.
                                Clas_MySQL.Adodb_Connection.Execute(Sql)

                                ' Geometria do Condutor
                                Sql = "INSERT INTO `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_pat` " & _
                                      "( " & _
                                          Field_Segment_Medium_Voltage_Pat & _
                                      ") " & _
                                      "(SELECT " & _
                                          Field_Segment_Medium_Voltage_Pat.Replace("id,", New_Segment_Medium_Voltage & " id,") & _
                                      "   FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_pat` " & _
                                      " WHERE `id` = " & Id_Segmento_Media_Tensao & _
                                      ")"
                                ' The _pat copy is built the same way; no later statement changes
                                ' it, so it keeps the original's values.
                                Clas_MySQL.Adodb_Connection.Execute(Sql)

                            End If


                            ' Altera o segmento novo
                            'BEGIN
                            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo` SET "

                            ' For the new segment, Way 1 replaces its notable point 2 with the new
                            ' point, leaving it from end 1 to the new point; otherwise its notable
                            ' point 1 is replaced. The point's id, sigla and descricao are written
                            ' together.
                            If Way = 1 Then

                                Sql = Sql & "  `id_ponto_notavel_2` = " & New_Id_Ponto_Notavel & _
                                      ", `sg_ponto_notavel_2` = " & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel, Sg_Notable_Point, True) & _
                                      ", `ds_ponto_notavel_2` = " & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel, Ds_Notable_Point, True)
                            Else
                                Sql = Sql & "  `id_ponto_notavel_1` = " & New_Id_Ponto_Notavel & _
                                      ", `sg_ponto_notavel_1` = " & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel, Sg_Notable_Point, True) & _
                                      ", `ds_ponto_notavel_1` = " & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel, Ds_Notable_Point, True)

                            End If

                            Sql = Sql & " WHERE `id` = " & New_Segment_Medium_Voltage

                            Clas_MySQL.Adodb_Connection.Execute(Sql)
                            '.END
                            ' Altera o cadastro
                            '.BEGIN
                            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` SET " & _
                                  "  `s_nox` = " & Clas_Main.Set_Double_MySql(New_Notable_Point_X) & _
                                  ", `s_noy` = " & Clas_Main.Set_Double_MySql(New_Notable_Point_Y) & _
                                  ", `vl_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Ajust_Vl_Length_1, Ajust_Vl_Length_2)) & _
                                  ", `vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Vl_Total_Length_1, Vl_Total_Length_2)) & _
                                  ", `vl_total_kg_fase` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Vl_Total_Kg_Phase_1, Vl_Total_Kg_Phase_2)) & _
                                  ", `vl_total_kg_neutro` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Vl_Total_Kg_Neutral_1, Vl_Total_Kg_Neutral_2)) & _
                                  " WHERE `id` = " & New_Segment_Medium_Voltage
                            ' The new segment gets the new point's coordinates as s_nox/s_noy and,
                            ' for Way 1, the part-1 figures (10 in the example); otherwise it gets
                            ' the part-2 figures. Total length and weights follow the same choice,
                            ' so the row stays consistent with its length.
                            Clas_MySQL.Adodb_Connection.Execute(Sql)
                            '.END

                            ' Altera o segmento original
                            'BEGIN
                            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo` SET "

                            ' The original is cut to the other side: Way 1 replaces its notable
                            ' point 1 with the new point, so it runs from the new point to end 2;
                            ' otherwise its notable point 2 is replaced. Each old end thus stays
                            ' on exactly one of the two segments.
                            If Way = 1 Then

                                Sql = Sql & "  `id_ponto_notavel_1` = " & New_Id_Ponto_Notavel & _
                                      ", `sg_ponto_notavel_1` = " & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel, Sg_Notable_Point, True) & _
                                      ", `ds_ponto_notavel_1` = " & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel, Ds_Notable_Point, True)
                            Else
                                Sql = Sql & "  `id_ponto_notavel_2` = " & New_Id_Ponto_Notavel & _
                                      ", `sg_ponto_notavel_2` = " & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel, Sg_Notable_Point, True) & _
                                      ", `ds_ponto_notavel_2` = " & Clas_Main.Set_String_MySql_Id(New_Id_Ponto_Notavel, Ds_Notable_Point, True)

                            End If

                            Sql = Sql & " WHERE `id` = " & Id_Segmento_Media_Tensao

                            Clas_MySQL.Adodb_Connection.Execute(Sql)
                            '.END
                            ' Altera o cadastro
                            '.BEGIN
                            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` SET " & _
                                  "  `f_nox` = " & Clas_Main.Set_Double_MySql(New_Notable_Point_X) & _
                                  ", `f_noy` = " & Clas_Main.Set_Double_MySql(New_Notable_Point_Y) & _
                                  ", `vl_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Ajust_Vl_Length_2, Ajust_Vl_Length_1)) & _
                                  ", `vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Vl_Total_Length_2, Vl_Total_Length_1)) & _
                                  ", `vl_total_kg_fase` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Vl_Total_Kg_Phase_2, Vl_Total_Kg_Phase_1)) & _
                                  ", `vl_total_kg_neutro` = " & Clas_Main.Set_Double_MySql(IIf(Way = 1, Vl_Total_Kg_Neutral_2, Vl_Total_Kg_Neutral_1)) & _
                                  " WHERE `id` = " & Id_Segmento_Media_Tensao
                            ' The original gets the new point's coordinates as f_nox/f_noy and the
                            ' other part's figures, the part-2 values (20 in the example) when Way
                            ' is 1. The two rows' lengths therefore together equal the two rounded
                            ' parts.
                            Clas_MySQL.Adodb_Connection.Execute(Sql)
                            '.END
                            Clas_MySQL.Adodb_Connection.Execute("COMMIT")
                            ' Cleared right after COMMIT, so a failure in the job creation below
                            ' does not send a ROLLBACK for a transaction that is already
                            ' committed.
                            In_Transaction = False

                            ' Follow-up jobs are queued for the new segment as "New" and for the
                            ' original as "Old" only after the commit, as CREATE EVENT would commit
                            ' the open transaction.
                            If New_Segment_Medium_Voltage > 0.0 Then

                                Call Create_Job_Segment_Medium_Voltage(New_Segment_Medium_Voltage, "New")

                            End If

                            If Id_Segmento_Media_Tensao > 0.0 Then

                                Call Create_Job_Segment_Medium_Voltage(Id_Segmento_Media_Tensao, "Old")


                            End If

                            ' This return skips the .Close() below; the Finally block closes Rst
                            ' instead.
                            Return True


                        End If
                        ' Reached when the recordset is open but holds no row.
                        .Close()
                    End If
                End With
            End If


            ' Reached when the query fails, the recordset is not open or the segment has no row;
            ' no transaction has started on any of these paths.
            Return False

        Catch ex As Exception

            ' The statements from the copy on run in one transaction, undone here.
            If In_Transaction Then Clas_MySQL.Adodb_Connection.Execute("ROLLBACK")
            ' The exception is discarded, and the caller sees only False.
            Return False
        Finally
            ' Closes the recordset on every exit, including the returns inside the With block that
            ' skip the .Close() there.
            If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
        End Try

    End Function

    ''' <summary>
    ''' Junta dois segmentos de média tensão
    ''' </summary>
    Public Function Join_Segment_Medium_Voltage(Id_Segment_Medium_Voltage As Double, Id_Notable_Point_1 As Double, S_Nox As Double, S_Noy As Double, Id_Notable_Point_2 As Double, F_Nox As Double, F_Noy As Double, Id_Segment_Medium_Voltage_Deative As Double, Vl_Length As Double, Vl_Total_Length As Double, Vl_Extra_Length As Double, Vl_Total_Phase As Double, Vl_Total_Neutral As Double) As Boolean

        ' The merged end points, coordinates, lengths and weights come from the caller and are
        ' written as given, without being recomputed or checked here.
        Try

            Dim Sql As String = String.Empty
            Dim Id_Situation As Double = 0.0
            Dim Sg_Situation As String = String.Empty
            Dim Ds_Situation As String = String.Empty

            ' The deactivated situation id comes from Mod_Business_Rules; its sigla and descricao
            ' are looked up so that all three situation columns can be written.
            Id_Situation = Mod_Business_Rules.Id_Segment_Medium_Voltage_Situation_Deactive
            Sg_Situation = Mod_Hand.Get_Value_Field_Table("`sigla`", Clas_Objetos.CO_Table_Situacao_Segmento_Media_Tensao, "`id` = " & Id_Situation, "", Clas_Main.Integracao.BD_Falcon, False, True)
            Ds_Situation = Mod_Hand.Get_Value_Field_Table("`descricao`", Clas_Objetos.CO_Table_Situacao_Segmento_Media_Tensao, "`id` = " & Id_Situation, "", Clas_Main.Integracao.BD_Falcon, False, True)

            ' A multi-table UPDATE joins the segment table (t1) to its _dlo table (t2) on equal
            ' id, so the end notable point ids in _dlo and the coordinates, lengths and weights in
            ' the main row change in one statement. If either row is missing, the join matches
            ' nothing and neither table changes.
            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` `t1`, " & vbCrLf & _
                  "`" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "_dlo` `t2` SET " & vbCrLf & _
                  "  `t2`.`id_ponto_notavel_1` = " & Id_Notable_Point_1 & vbCrLf & _
                  ", `t1`.`s_nox` = " & Clas_Main.Set_Double_MySql(S_Nox) & vbCrLf & _
                  ", `t1`.`s_noy` = " & Clas_Main.Set_Double_MySql(S_Noy) & vbCrLf & _
                  ", `t2`.`id_ponto_notavel_2` = " & Id_Notable_Point_2 & vbCrLf & _
                  ", `t1`.`f_nox` = " & Clas_Main.Set_Double_MySql(F_Nox) & vbCrLf & _
                  ", `t1`.`f_noy` = " & Clas_Main.Set_Double_MySql(F_Noy) & vbCrLf & _
                  ", `t1`.`vl_comprimento` = " & Clas_Main.Set_Double_MySql(Vl_Length) & vbCrLf & _
                  ", `t1`.`vl_total_comprimento` = " & Clas_Main.Set_Double_MySql(Vl_Total_Length) & vbCrLf & _
                  ", `t1`.`vl_comprimento_extra` = " & Clas_Main.Set_Double_MySql(Vl_Extra_Length) & vbCrLf & _
                  ", `t1`.`vl_total_kg_fase` = " & Clas_Main.Set_Double_MySql(Vl_Total_Phase) & vbCrLf & _
                  ", `t1`.`vl_total_kg_neutro` = " & Clas_Main.Set_Double_MySql(Vl_Total_Neutral) & vbCrLf & _
                  " WHERE `t1`.`id` = " & Id_Segment_Medium_Voltage & vbCrLf & _
                  " AND `t2`.`id` = `t1`.`id`"
            Clas_MySQL.Adodb_Connection.Execute(Sql)

            ' Deactivates the absorbed segment by setting ativo = 0 and writing its situation
            ' columns. The sg_ and ds_ column names come from the situation column constant with
            ' "id_" replaced, and since every "id_" in the name is replaced, the constant should
            ' contain it only as the prefix.
            Sql = "UPDATE `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_Table_Segmento_Media_Tensao.Replace("`", "") & "` SET " & vbCrLf & _
                    "  `ativo` = 0" & vbCrLf & _
                    ", `" & Clas_Objetos.CO_Column_Id_Situacao_Segmento_Media_Tensao.Replace("`", "") & "` = " & Id_Situation & vbCrLf & _
                    ", `" & Clas_Objetos.CO_Column_Id_Situacao_Segmento_Media_Tensao.Replace("`", "").Replace("id_", "sg_") & "` = " & Clas_Main.Set_String_MySql_Id(Id_Situation, Sg_Situation, True) & vbCrLf & _
                    ", `" & Clas_Objetos.CO_Column_Id_Situacao_Segmento_Media_Tensao.Replace("`", "").Replace("id_", "ds_") & "` = " & Clas_Main.Set_String_MySql_Id(Id_Situation, Ds_Situation, True) & vbCrLf & _
                    " WHERE `id` = " & Id_Segment_Medium_Voltage_Deative

            ' The two UPDATEs run without a transaction. If this one fails after the first
            ' succeeded, the surviving segment already holds the merged values while the other
            ' stays active, and the function returns False.
            Clas_MySQL.Adodb_Connection.Execute(Sql)

            ' Jobs are queued with "_active" for the surviving segment and "_deactive" for the one
            ' switched off; unlike in the split, no id check guards these calls.
            Call Create_Job_Segment_Medium_Voltage(Id_Segment_Medium_Voltage, "_active")
            Call Create_Job_Segment_Medium_Voltage(Id_Segment_Medium_Voltage_Deative, "_deactive")

            Return True

        Catch ex As Exception

            ' A failure in either UPDATE, in a lookup or in a job call ends here, and the
            ' exception is discarded.
            Return False

        End Try

    End Function

#End Region


#End Region

End Module
