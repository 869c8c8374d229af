' Records one low-voltage segment movement as a group of rows in the DMV tables. It reads four
' grids in a fixed order: segments taken out, material reports, segments put in, and warehouse
' outputs. Each accepted row becomes one INSERT ... SET statement, built as text and run at once
' on the shared ADODB connection. The first segment row inserted supplies the id that later rows
' store in id_parent, so the loop order decides which rows can see it. Segment rows also queue a
' status update per segment, and that batch runs only after every insert has gone through. Any
' exception stops the remaining work, shows a message box and makes the function return False.
Imports ADODB
Imports System.ComponentModel
Imports GemBox.Spreadsheet

Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Sup.Clas_Controles
Imports Falcon_Sup.Mod_Tela
Imports Falcon_Sup.Mod_String
Imports Falcon_Dic.Clas_Objetos


Partial Module Mod_Query


    ''' <summary>
    ''' Returns True once all four grids are written and the job batch has run, and False after any
    ''' exception. The grids are only read here; none of the ByRef parameters is reassigned. Rows
    ''' are taken in grid order, and only rows whose key ids are positive numbers are written, so a
    ''' grid with no such rows adds nothing.
    ''' </summary>
    Public Function Add_Segment_Lower_Voltage_Dmv(ByRef DataGridView_Owner_New As DataGridView, ByRef DataGridView_Owner_Old As DataGridView,
                                                  ByRef DataGridView_Owner_Report As DataGridView, ByRef DataGridView_Owner_Out As DataGridView) As Boolean
        ' Each statement runs as soon as it is built. A failure partway through therefore leaves
        ' the rows before it already sent to the server, and the Catch below decides what is
        ' reported and whether ROLLBACK is sent.
        Try

            Dim result As Boolean = False
            ' Holds one INSERT at a time. Each row starts it again with a plain assignment, so no
            ' text carries over from one row or table to the next.
            Dim Query As String = ""
            ' Collects one status update per written segment row, joined by line breaks, and is
            ' run as a single batch by Execute_Job at the end.
            Dim Query_Job As String = ""

            ' Stays 0 until the first segment row is inserted, then holds that row's
            ' auto-increment id for the rest of the call. Every insert writes it into id_parent as
            ' a plain number.
            Dim Id_Parent As Double = 0
            ' Ids of report rows stored while Id_Parent was still 0, each after a comma.
            Dim Id_Report_Orphans As String = String.Empty

            ' Reused across all rows of both segment loops. Each row reassigns it before the gate
            ' test, so a skipped row cannot inherit the previous row's value.
            Dim Id_Segmento_Baixa_Tensao As Double = 0
            ' These ids are read fresh from each row before its INSERT. A value that is not
            ' numeric becomes 0, and 0 is later written as SQL NULL.
            Dim Id_Tipo_Pnt_Movimento As Long = 0
            Dim Id_tipo_pnt_causas As Long = 0
            Dim Id_tipo_pnt_mov_clas As Long = 0
            Dim Id_tipo_eq_movimento As Long = 0
            Dim Id_tipo_motivo_movimento As Long = 0
            Dim Id_Material_Almox_Fase As Double = 0
            Dim Id_Material_Almox_Neutro As Double = 0
            Dim Id_Prj As Double = 0
            Dim Id_Pat As Double = 0
            Dim Id_Pat_Det As Double = 0

            Dim Id_Seq_Fatd As Double = 0
            Dim Id_OS_Fatd As Double = 0
            ' Declared Integer, unlike the other ids, so the cell value is converted to a 32-bit
            ' integer when assigned.
            Dim Id_Sub_OS_Fatd As Integer = 0
            Dim Id_Regiao As Long = 0

            Dim Id_Tipo_Situacao_Dmv As Long = 0
            Dim Id_Situacao_Segmento_Baixa_Tensao As Double = 0

            Dim Id_Segmento_Condutor As Double = 0
            ' Each row replaces these with its cell date or with the 01/01/1900 sentinel; the
            ' sentinel makes the INSERT leave the column out.
            Dim dt_instalacao As DateTime = Nothing
            Dim dt_retirado As DateTime = Nothing

            ' Chooses the status sent to the job batch for old rows. New rows always set it to
            ' False.
            Dim Desativa As Boolean = False

            ' Report key; together with Id_Material it decides whether a report row is written.
            Dim Id_Laudo_Almox As Double = 0

            ' Output key; together with Id_Material it decides whether an output row is written.
            Dim Id_Saida_Almox As Double = 0

            ' Shared by the report and output loops: it holds the origin material for reports and
            ' the material for outputs, reassigned per row.
            Dim Id_Material As Double = 0

            ' Segments leaving service are written first, so when this grid has a valid row, the
            ' first one becomes the parent of everything after it.
            With DataGridView_Owner_Old
                If .Rows.Count > 0 Then
                    For Each _Row_ As DataGridViewRow In .Rows
                        With _Row_
                            ' The segment id is the gate: a blank, non-numeric or zero id skips
                            ' the whole row, and that row also queues no job update. IIf evaluates
                            ' both branches, so the cell is read even when it is not numeric; only
                            ' the result is chosen.
                            Id_Segmento_Baixa_Tensao = IIf(IsNumeric(.Cells("id_segmento_baixa_tensao").Value), .Cells("id_segmento_baixa_tensao").Value, 0)
                            If Id_Segmento_Baixa_Tensao > 0 Then
                                Id_Tipo_Pnt_Movimento = IIf(IsNumeric(.Cells("id_tipo_pnt_movimento").Value), .Cells("id_tipo_pnt_movimento").Value, 0)
                                Id_tipo_pnt_causas = IIf(IsNumeric(.Cells("id_tipo_pnt_causas").Value), .Cells("id_tipo_pnt_causas").Value, 0)
                                Id_tipo_pnt_mov_clas = IIf(IsNumeric(.Cells("id_tipo_pnt_mov_clas").Value), .Cells("id_tipo_pnt_mov_clas").Value, 0)

                                Id_tipo_eq_movimento = IIf(IsNumeric(.Cells("id_tipo_eq_movimento").Value), .Cells("id_tipo_eq_movimento").Value, 0)
                                Id_tipo_motivo_movimento = IIf(IsNumeric(.Cells("id_tipo_motivo_movimento").Value), .Cells("id_tipo_motivo_movimento").Value, 0)

                                Id_Material_Almox_Fase = IIf(IsNumeric(.Cells("id_material_almox_fase").Value), .Cells("id_material_almox_fase").Value, 0)
                                Id_Material_Almox_Neutro = IIf(IsNumeric(.Cells("id_material_almox_neutro").Value), .Cells("id_material_almox_neutro").Value, 0)

                                ' Id_Prj is also reused by the report and output loops, but each
                                ' of those loops reassigns it for every row.
                                Id_Prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)
                                Id_Pat = IIf(IsNumeric(.Cells("id_pat").Value), .Cells("id_pat").Value, 0)
                                Id_Pat_Det = IIf(IsNumeric(.Cells("id_pat_det").Value), .Cells("id_pat_det").Value, 0)

                                Id_Seq_Fatd = IIf(IsNumeric(.Cells("id_seq_fatd").Value), .Cells("id_seq_fatd").Value, 0)
                                Id_OS_Fatd = IIf(IsNumeric(.Cells("id_os_fatd").Value), .Cells("id_os_fatd").Value, 0)
                                Id_Sub_OS_Fatd = IIf(IsNumeric(.Cells("id_sub_os_fatd").Value), .Cells("id_sub_os_fatd").Value, 0)
                                Id_Regiao = IIf(IsNumeric(.Cells("id_regiao").Value), .Cells("id_regiao").Value, 0)

                                Id_Tipo_Situacao_Dmv = IIf(IsNumeric(.Cells("id_tipo_situacao_dmv").Value), .Cells("id_tipo_situacao_dmv").Value, 0)
                                ' CLng rounds any fraction to a whole number before the value is
                                ' stored in the Double, using banker's rounding at .5: 7.5 becomes
                                ' 8 and 6.5 becomes 6.
                                Id_Situacao_Segmento_Baixa_Tensao = CLng(IIf(IsNumeric(.Cells("id_situacao_segmento_baixa_tensao").Value), .Cells("id_situacao_segmento_baixa_tensao").Value, 0))

                                ' Rounded the same way as the situation id, so a fractional
                                ' conductor id never reaches the INSERT.
                                Id_Segmento_Condutor = CLng(IIf(IsNumeric(.Cells("id_segmento_condutor").Value), .Cells("id_segmento_condutor").Value, 0))
                                ' A cell that is not a date falls back to the text 01/01/1900,
                                ' which is converted to DateTime on assignment. The INSERT later
                                ' treats that day as "no date".
                                dt_instalacao = IIf(IsDate(.Cells("dt_instalacao").Value), .Cells("dt_instalacao").Value, "01/01/1900")
                                dt_retirado = IIf(IsDate(.Cells("dt_retirado").Value), .Cells("dt_retirado").Value, "01/01/1900")

                                ' Only a cell that compares equal to 1 marks the row as
                                ' deactivated. Every other value leads to the retired status in
                                ' the job batch below.
                                Desativa = IIf(.Cells("desativa").Value = 1, True, False)

                                ' Any backtick inside the database or table name is removed before
                                ' the name is wrapped in backticks, so each name stays one quoted
                                ' identifier.
                                Query = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Baixa_Tensao_Dmv.Replace("`", "") & "` SET " & vbCrLf

                                '*****************************************************
                                'insere os dados comuns em todas as tabelas
                                '*****************************************************
                                Query &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                                Query &= vbCrLf
                                ' The first inserted segment row writes 0 here, because Id_Parent
                                ' is filled only after that row's Execute. For example, if the
                                ' first old row gets id 500, it stores id_parent 0 and every
                                ' following row stores 500.
                                Query &= ", `id_parent` = " & Id_Parent & vbCrLf

                                ' Each id column is written as the number when it is above 0, and
                                ' as the word NULL otherwise: 12 gives `id_x` = 12, and 0 gives
                                ' `id_x` = NULL. The gate above already makes this one positive.
                                Query &= ", `id_segmento_baixa_tensao` = " & IIf(Id_Segmento_Baixa_Tensao > 0, Id_Segmento_Baixa_Tensao, "NULL") & vbCrLf
                                ' Code and description texts are passed to Set_String_MySql_Id
                                ' together with their id. The helper's result is appended as it
                                ' is, with no quotes added here.
                                Query &= ", `sg_segmento_baixa_tensao` = " & Set_String_MySql_Id(Id_Segmento_Baixa_Tensao, .Cells("sg_segmento_baixa_tensao").Value, True) & vbCrLf
                                Query &= ", `ds_segmento_baixa_tensao` = " & Set_String_MySql_Id(Id_Segmento_Baixa_Tensao, .Cells("ds_segmento_baixa_tensao").Value, True) & vbCrLf

                                ' The movement date comes straight from the cell and is placed
                                ' inside quotes added here around the text from Set_Date_MySql.
                                Query &= ", `dt_movimento` = '" & Set_Date_MySql(.Cells("dt_movimento").Value, True) & "'" & vbCrLf

                                ' The movement-type, reason and pnt lookups each follow the same
                                ' pattern: the id or NULL, then its code and description passed
                                ' with that id.
                                Query &= ", `id_tipo_eq_movimento` = " & IIf(Id_tipo_eq_movimento > 0, Id_tipo_eq_movimento, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_tipo_eq_movimento, .Cells("sg_tipo_eq_movimento").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_tipo_eq_movimento, .Cells("ds_tipo_eq_movimento").Value, True) & vbCrLf

                                Query &= ", `id_tipo_motivo_movimento` = " & IIf(Id_tipo_motivo_movimento > 0, Id_tipo_motivo_movimento, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_tipo_motivo_movimento, .Cells("sg_tipo_motivo_movimento").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_tipo_motivo_movimento, .Cells("ds_tipo_motivo_movimento").Value, True) & vbCrLf

                                Query &= ", `id_tipo_pnt_movimento` = " & IIf(Id_Tipo_Pnt_Movimento > 0, Id_Tipo_Pnt_Movimento, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_pnt_movimento` = " & Set_String_MySql_Id(Id_Tipo_Pnt_Movimento, .Cells("sg_tipo_pnt_movimento").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_pnt_movimento` = " & Set_String_MySql_Id(Id_Tipo_Pnt_Movimento, .Cells("ds_tipo_pnt_movimento").Value, True) & vbCrLf

                                Query &= ", `id_tipo_pnt_mov_clas` = " & IIf(Id_tipo_pnt_mov_clas > 0, Id_tipo_pnt_mov_clas, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_pnt_mov_clas` = " & Set_String_MySql_Id(Id_tipo_pnt_mov_clas, .Cells("sg_tipo_pnt_mov_clas").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_pnt_mov_clas` = " & Set_String_MySql_Id(Id_tipo_pnt_mov_clas, .Cells("ds_tipo_pnt_mov_clas").Value, True) & vbCrLf

                                Query &= ", `id_tipo_pnt_causas` = " & IIf(Id_tipo_pnt_causas > 0, Id_tipo_pnt_causas, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_pnt_causas` = " & Set_String_MySql_Id(Id_tipo_pnt_causas, .Cells("sg_tipo_pnt_causas").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_pnt_causas` = " & Set_String_MySql_Id(Id_tipo_pnt_causas, .Cells("ds_tipo_pnt_causas").Value, True) & vbCrLf

                                Query &= ", `id_prj` = " & IIf(Id_Prj > 0, Id_Prj, "NULL") & vbCrLf
                                Query &= ", `sg_prj` = " & Set_String_MySql_Id(Id_Prj, .Cells("sg_prj").Value, True) & vbCrLf
                                Query &= ", `ds_prj` = " & Set_String_MySql_Id(Id_Prj, .Cells("ds_prj").Value, True) & vbCrLf

                                ' Free-text fields are wrapped in single quotes here around the
                                ' output of Set_String_MySql, unlike the id-paired texts above.
                                Query &= ", `observacao` = '" & Set_String_MySql(.Cells("observacao").Value, True) & "'" & vbCrLf

                                Query &= ", `validacao` = '" & Set_String_MySql(.Cells("validacao").Value, True) & "'" & vbCrLf

                                Query &= ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & vbCrLf
                                ' The pat, pat-detail and material texts pass False as the third
                                ' argument, where the code/description pairs pass True.
                                Query &= ", `ds_pat` = " & Set_String_MySql_Id(Id_Pat, .Cells("ds_pat").Value, False) & vbCrLf

                                Query &= ", `id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & vbCrLf
                                Query &= ", `modelo` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("modelo").Value, False) & vbCrLf
                                Query &= ", `ordem` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("ordem").Value, False) & vbCrLf
                                Query &= ", `sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("sub_ordem").Value, False) & vbCrLf

                                ' These three ids have no paired text columns; each is written
                                ' only as a number or NULL.
                                Query &= ", `id_seq_fatd` = " & IIf(Id_Seq_Fatd > 0, Id_Seq_Fatd, "NULL") & vbCrLf
                                Query &= ", `id_os_fatd` = " & IIf(Id_OS_Fatd > 0, Id_OS_Fatd, "NULL") & vbCrLf
                                Query &= ", `id_sub_os_fatd` = " & IIf(Id_Sub_OS_Fatd > 0, Id_Sub_OS_Fatd, "NULL") & vbCrLf

                                Query &= ", `id_regiao` = " & IIf(Id_Regiao > 0, Id_Regiao, "NULL") & vbCrLf
                                Query &= ", `sg_regiao` = " & Set_String_MySql_Id(Id_Regiao, .Cells("sg_regiao").Value, True) & vbCrLf
                                Query &= ", `ds_regiao` = " & Set_String_MySql_Id(Id_Regiao, .Cells("ds_regiao").Value, True) & vbCrLf

                                Query &= ", `id_tipo_situacao_dmv` = " & IIf(Id_Tipo_Situacao_Dmv > 0, Id_Tipo_Situacao_Dmv, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Tipo_Situacao_Dmv, .Cells("sg_tipo_situacao_dmv").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Tipo_Situacao_Dmv, .Cells("ds_tipo_situacao_dmv").Value, True) & vbCrLf

                                ' Segment rows always carry an empty report and output link. Those
                                ' ids are stored instead in the separate report and output tables
                                ' written below.
                                Query &= ", `id_laudo_almox` = NULL" & vbCrLf
                                Query &= ", `ds_laudo_almox` = ''" & vbCrLf

                                Query &= ", `id_saida_almox` = NULL" & vbCrLf
                                Query &= ", `ds_saida_almox` = ''" & vbCrLf

                                ' The situation id was already rounded by CLng above, so only
                                ' whole numbers reach this test.
                                Query &= ", `id_situacao_segmento_baixa_tensao` = " & IIf(Id_Situacao_Segmento_Baixa_Tensao > 0, Id_Situacao_Segmento_Baixa_Tensao, "NULL") & vbCrLf
                                Query &= ", `sg_situacao_segmento_baixa_tensao` = " & Set_String_MySql_Id(Id_Situacao_Segmento_Baixa_Tensao, .Cells("sg_situacao_segmento_baixa_tensao").Value, True) & vbCrLf
                                Query &= ", `ds_situacao_segmento_baixa_tensao` = " & Set_String_MySql_Id(Id_Situacao_Segmento_Baixa_Tensao, .Cells("ds_situacao_segmento_baixa_tensao").Value, True) & vbCrLf

                                Query &= ", `id_segmento_condutor` = " & IIf(Id_Segmento_Condutor > 0, Id_Segmento_Condutor, "NULL") & vbCrLf
                                Query &= ", `sg_segmento_condutor` = " & Set_String_MySql_Id(Id_Segmento_Condutor, .Cells("sg_segmento_condutor").Value, True) & vbCrLf
                                Query &= ", `ds_segmento_condutor` = " & Set_String_MySql_Id(Id_Segmento_Condutor, .Cells("ds_segmento_condutor").Value, True) & vbCrLf

                                Query &= ", `id_material_almox_fase` = " & IIf(Id_Material_Almox_Fase > 0, Id_Material_Almox_Fase, "NULL") & vbCrLf
                                Query &= ", `ds_material_almox_fase` = " & Set_String_MySql_Id(Id_Material_Almox_Fase, .Cells("ds_material_almox_fase").Value, False) & vbCrLf

                                Query &= ", `id_material_almox_neutro` = " & IIf(Id_Material_Almox_Neutro > 0, Id_Material_Almox_Neutro, "NULL") & vbCrLf
                                Query &= ", `ds_material_almox_neutro` = " & Set_String_MySql_Id(Id_Material_Almox_Neutro, .Cells("ds_material_almox_neutro").Value, False) & vbCrLf

                                ' Measures fall back to 0 when not numeric and go through
                                ' Set_Double_MySql unrounded. The report and output tables, by
                                ' contrast, round before writing.
                                Query &= ", `vl_comprimento` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_comprimento").Value), .Cells("vl_comprimento").Value, 0)) & vbCrLf
                                Query &= ", `vl_comprimento_extra` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_comprimento_extra").Value), .Cells("vl_comprimento_extra").Value, 0)) & vbCrLf
                                Query &= ", `vl_total_comprimento` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)) & vbCrLf
                                Query &= ", `vl_total_kg_fase` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_kg_fase").Value), .Cells("vl_total_kg_fase").Value, 0)) & vbCrLf
                                Query &= ", `vl_total_kg_neutro` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_kg_neutro").Value), .Cells("vl_total_kg_neutro").Value, 0)) & vbCrLf

                                ' The installation date is written only when it falls after
                                ' 01/01/1900. A blank cell yields the sentinel, fails the test,
                                ' and the column is left out, so the table's own default applies.
                                ' IIf still builds the date text in both cases.
                                Query &= IIf(dt_instalacao.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(dt_instalacao, True) & "'" & vbCrLf, "")
                                Query &= IIf(dt_retirado.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(dt_retirado, True) & "'" & vbCrLf, "")

                                ' Uses the cell directly as the IIf condition, so the cell value
                                ' is converted to Boolean and a true value writes 1.
                                Query &= ", `desativa` = " & IIf(.Cells("desativa").Value, 1, 0) & vbCrLf
                                ' ctrl_par becomes 1 when validacao has any text besides spaces: "
                                ' ok " gives 1 and "   " gives 0.
                                Query &= ", `ctrl_par` = " & IIf(.Cells("validacao").Value.Trim.Length > 0, 1, 0) & vbCrLf

                                ' Every row inserted by this function is marked as non-default and
                                ' active.
                                Query &= ", `padrao` = 0" & vbCrLf
                                Query &= ", `ativo` = 1" & vbCrLf

                                ' The fields from Set_User_Table_Name are appended last. Any new
                                ' column must be added before this line so that it stays inside
                                ' the SET list.
                                Query &= Set_User_Table_Name("", "")

                                ' Runs the statement immediately; its return value is not read.
                                Adodb_Connection.Execute(Query)
                                ' Only the first inserted segment row fetches its new id. After
                                ' that, Id_Parent stays fixed for the rest of the call.
                                If Id_Parent = 0 Then
                                    ' The last insert id is asked for straight after the Execute,
                                    ' with no other statement on the connection in between, so it
                                    ' refers to this row.
                                    Id_Parent = Get_Last_Insert_ID(CO_Table_Segmento_Baixa_Tensao_Dmv, Integracao.BD_Falcon)
                                End If

                                ' Adds a line break before every entry except the first, then
                                ' queues the status update for this segment: deactivated when
                                ' Desativa is set, retired otherwise, dated with the row's
                                ' dt_movimento cell. For example, two old rows give job1, a line
                                ' break, then job2.
                                Query_Job &= IIf(Query_Job.Trim.Length > 0, vbCrLf, "") & Get_Query_Job_Upd_Segment_Lower_Voltage(Id_Segmento_Baixa_Tensao, IIf(Desativa, Id_Segment_Lower_Voltage_Situation_Deactive, Id_Segment_Lower_Voltage_Situation_Retired), .Cells("dt_movimento").Value)

                            End If
                        End With
                    Next

                End If

            End With

            ' Report rows take whatever Id_Parent the old-segment loop left behind. This loop runs
            ' before the new-segment loop. If no old row was inserted, report rows are written
            ' with id_parent = 0 and linked once the first new row becomes the parent.
            With DataGridView_Owner_Report
                ' Report rows are written after the old segments but before the new ones.
                If .Rows.Count > 0 Then
                    For Each _Row_ As DataGridViewRow In .Rows
                        With _Row_
                            ' Ids are re-read for every row, so values from a skipped row never
                            ' reach the next INSERT.
                            Id_Laudo_Almox = IIf(IsNumeric(.Cells("id_laudo_almox").Value), .Cells("id_laudo_almox").Value, 0)
                            Id_Material = IIf(IsNumeric(.Cells("id_material_origem").Value), .Cells("id_material_origem").Value, 0)
                            Id_Prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)

                            ' A report row is written only when both its report id and its origin
                            ' material id are positive; otherwise it is skipped silently.
                            If Id_Laudo_Almox > 0 AndAlso Id_Material > 0 Then

                                ' Same backtick handling as the segment insert, applied to the
                                ' report table name.
                                Query = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Baixa_Tensao_Laudo_Dmv.Replace("`", "") & "` SET " & vbCrLf

                                Query &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                                Query &= vbCrLf
                                ' Here this is the first old segment's id, or 0 when the old grid
                                ' wrote nothing.
                                Query &= ", `id_parent` = " & Id_Parent & vbCrLf

                                Query &= ", `id_prj` = " & IIf(Id_Prj > 0, Id_Prj, "NULL") & vbCrLf
                                Query &= ", `sg_prj` = " & Set_String_MySql_Id(Id_Prj, .Cells("sg_prj").Value, True) & vbCrLf
                                Query &= ", `ds_prj` = " & Set_String_MySql_Id(Id_Prj, .Cells("ds_prj").Value, True) & vbCrLf

                                Query &= ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & vbCrLf
                                Query &= ", `ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, .Cells("ds_laudo_almox").Value, True) & vbCrLf
                                ' Every origin and destination text is paired with the material
                                ' id, so they all follow whether that id is set.
                                Query &= ", `id_material_origem` = " & IIf(Id_Material > 0, Id_Material, "NULL") & vbCrLf
                                Query &= ", `descr_material_origem` = " & Set_String_MySql_Id(Id_Material, .Cells("descr_material_origem").Value, True) & vbCrLf
                                Query &= ", `unidade_origem` = " & Set_String_MySql_Id(Id_Material, .Cells("unidade_origem").Value, True) & vbCrLf
                                ' Quantities fall back to 0 when the cell is not numeric and are
                                ' written unrounded.
                                Query &= ", `quantidade_origem` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_origem").Value), .Cells("quantidade_origem").Value, 0)) & vbCrLf

                                Query &= ", `almox_origem` = " & Set_String_MySql_Id(Id_Material, .Cells("almox_origem").Value, True) & vbCrLf
                                Query &= ", `destino` = " & Set_String_MySql_Id(Id_Material, .Cells("destino").Value, True) & vbCrLf
                                Query &= ", `unidade_destino` = " & Set_String_MySql_Id(Id_Material, .Cells("unidade_destino").Value, True) & vbCrLf
                                Query &= ", `quantidade_destino` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_destino").Value), .Cells("quantidade_destino").Value, 0)) & vbCrLf
                                Query &= ", `almox_destino` = " & Set_String_MySql_Id(Id_Material, .Cells("almox_destino").Value, True) & vbCrLf

                                ' The conversion factor and the weight are rounded to 5 decimals,
                                ' and the length to 2, before formatting: 0.1234567 becomes
                                ' 0.12346, and 15.678 becomes 15.68.
                                Query &= ", `vl_fator_conversao` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_fator_conversao").Value), .Cells("vl_fator_conversao").Value, 0)), 5)) & vbCrLf

                                Query &= ", `vl_total_comprimento` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)), 2)) & vbCrLf
                                Query &= ", `vl_total_kg` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_kg").Value), .Cells("vl_total_kg").Value, 0)), 5)) & vbCrLf

                                Query &= ", `padrao` = 0" & vbCrLf
                                Query &= ", `ativo` = 1" & vbCrLf

                                ' The user fields go last here as well, after the fixed padrao and
                                ' ativo values.
                                Query &= Set_User_Table_Name("", "")

                                Adodb_Connection.Execute(Query)
                                ' While no parent exists yet, the new report row's id is appended
                                ' after a comma: ids 41 and 42 give ",41,42". Once Id_Parent is
                                ' set, nothing more is added.
                                If Id_Parent = 0 Then Id_Report_Orphans &= "," & Get_Last_Insert_ID(CO_Table_Segmento_Baixa_Tensao_Laudo_Dmv, Integracao.BD_Falcon)

                            End If
                        End With
                    Next

                End If

            End With

            ' Segments going into service. If the old grid wrote nothing, the first valid row here
            ' becomes the parent.
            With DataGridView_Owner_New
                If .Rows.Count > 0 Then
                    For Each _Row_ As DataGridViewRow In .Rows
                        With _Row_
                            ' Same gate as the old loop: without a positive segment id, the row is
                            ' neither inserted nor queued.
                            Id_Segmento_Baixa_Tensao = IIf(IsNumeric(.Cells("id_segmento_baixa_tensao").Value), .Cells("id_segmento_baixa_tensao").Value, 0)
                            If Id_Segmento_Baixa_Tensao > 0 Then
                                Id_Tipo_Pnt_Movimento = IIf(IsNumeric(.Cells("id_tipo_pnt_movimento").Value), .Cells("id_tipo_pnt_movimento").Value, 0)
                                Id_tipo_pnt_causas = IIf(IsNumeric(.Cells("id_tipo_pnt_causas").Value), .Cells("id_tipo_pnt_causas").Value, 0)
                                Id_tipo_pnt_mov_clas = IIf(IsNumeric(.Cells("id_tipo_pnt_mov_clas").Value), .Cells("id_tipo_pnt_mov_clas").Value, 0)

                                Id_tipo_eq_movimento = IIf(IsNumeric(.Cells("id_tipo_eq_movimento").Value), .Cells("id_tipo_eq_movimento").Value, 0)
                                Id_tipo_motivo_movimento = IIf(IsNumeric(.Cells("id_tipo_motivo_movimento").Value), .Cells("id_tipo_motivo_movimento").Value, 0)

                                Id_Material_Almox_Fase = IIf(IsNumeric(.Cells("id_material_almox_fase").Value), .Cells("id_material_almox_fase").Value, 0)
                                Id_Material_Almox_Neutro = IIf(IsNumeric(.Cells("id_material_almox_neutro").Value), .Cells("id_material_almox_neutro").Value, 0)

                                Id_Prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)
                                Id_Pat = IIf(IsNumeric(.Cells("id_pat").Value), .Cells("id_pat").Value, 0)
                                Id_Pat_Det = IIf(IsNumeric(.Cells("id_pat_det").Value), .Cells("id_pat_det").Value, 0)

                                Id_Seq_Fatd = IIf(IsNumeric(.Cells("id_seq_fatd").Value), .Cells("id_seq_fatd").Value, 0)
                                Id_OS_Fatd = IIf(IsNumeric(.Cells("id_os_fatd").Value), .Cells("id_os_fatd").Value, 0)
                                Id_Sub_OS_Fatd = IIf(IsNumeric(.Cells("id_sub_os_fatd").Value), .Cells("id_sub_os_fatd").Value, 0)
                                Id_Regiao = IIf(IsNumeric(.Cells("id_regiao").Value), .Cells("id_regiao").Value, 0)

                                Id_Tipo_Situacao_Dmv = IIf(IsNumeric(.Cells("id_tipo_situacao_dmv").Value), .Cells("id_tipo_situacao_dmv").Value, 0)
                                ' Rounded by CLng before storage, as in the old loop.
                                Id_Situacao_Segmento_Baixa_Tensao = CLng(IIf(IsNumeric(.Cells("id_situacao_segmento_baixa_tensao").Value), .Cells("id_situacao_segmento_baixa_tensao").Value, 0))

                                Id_Segmento_Condutor = CLng(IIf(IsNumeric(.Cells("id_segmento_condutor").Value), .Cells("id_segmento_condutor").Value, 0))
                                ' Falls back to the same sentinel day, which makes the INSERT omit
                                ' dt_retirado for rows without a removal date.
                                dt_instalacao = IIf(IsDate(.Cells("dt_instalacao").Value), .Cells("dt_instalacao").Value, "01/01/1900")
                                dt_retirado = IIf(IsDate(.Cells("dt_retirado").Value), .Cells("dt_retirado").Value, "01/01/1900")

                                ' New rows are never deactivations. The desativa column below is
                                ' also written as a fixed 0.
                                Desativa = False

                                ' The same segment table receives both old and new rows; they are
                                ' told apart by desativa and by the status queued for each.
                                Query = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Baixa_Tensao_Dmv.Replace("`", "") & "` SET " & vbCrLf

                                '*****************************************************
                                'insere os dados comuns em todas as tabelas
                                '*****************************************************
                                Query &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                                Query &= vbCrLf
                                ' This is 0 only for the very first new row when the old grid
                                ' wrote no segment; every other new row gets the parent id.
                                Query &= ", `id_parent` = " & Id_Parent & vbCrLf

                                Query &= ", `id_segmento_baixa_tensao` = " & IIf(Id_Segmento_Baixa_Tensao > 0, Id_Segmento_Baixa_Tensao, "NULL") & vbCrLf
                                Query &= ", `sg_segmento_baixa_tensao` = " & Set_String_MySql_Id(Id_Segmento_Baixa_Tensao, .Cells("sg_segmento_baixa_tensao").Value, True) & vbCrLf
                                Query &= ", `ds_segmento_baixa_tensao` = " & Set_String_MySql_Id(Id_Segmento_Baixa_Tensao, .Cells("ds_segmento_baixa_tensao").Value, True) & vbCrLf

                                Query &= ", `dt_movimento` = '" & Set_Date_MySql(.Cells("dt_movimento").Value, True) & "'" & vbCrLf

                                Query &= ", `id_tipo_eq_movimento` = " & IIf(Id_tipo_eq_movimento > 0, Id_tipo_eq_movimento, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_tipo_eq_movimento, .Cells("sg_tipo_eq_movimento").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_tipo_eq_movimento, .Cells("ds_tipo_eq_movimento").Value, True) & vbCrLf

                                Query &= ", `id_tipo_motivo_movimento` = " & IIf(Id_tipo_motivo_movimento > 0, Id_tipo_motivo_movimento, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_tipo_motivo_movimento, .Cells("sg_tipo_motivo_movimento").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_tipo_motivo_movimento, .Cells("ds_tipo_motivo_movimento").Value, True) & vbCrLf

                                Query &= ", `id_tipo_pnt_movimento` = " & IIf(Id_Tipo_Pnt_Movimento > 0, Id_Tipo_Pnt_Movimento, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_pnt_movimento` = " & Set_String_MySql_Id(Id_Tipo_Pnt_Movimento, .Cells("sg_tipo_pnt_movimento").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_pnt_movimento` = " & Set_String_MySql_Id(Id_Tipo_Pnt_Movimento, .Cells("ds_tipo_pnt_movimento").Value, True) & vbCrLf

                                Query &= ", `id_tipo_pnt_mov_clas` = " & IIf(Id_tipo_pnt_mov_clas > 0, Id_tipo_pnt_mov_clas, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_pnt_mov_clas` = " & Set_String_MySql_Id(Id_tipo_pnt_mov_clas, .Cells("sg_tipo_pnt_mov_clas").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_pnt_mov_clas` = " & Set_String_MySql_Id(Id_tipo_pnt_mov_clas, .Cells("ds_tipo_pnt_mov_clas").Value, True) & vbCrLf

                                Query &= ", `id_tipo_pnt_causas` = " & IIf(Id_tipo_pnt_causas > 0, Id_tipo_pnt_causas, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_pnt_causas` = " & Set_String_MySql_Id(Id_tipo_pnt_causas, .Cells("sg_tipo_pnt_causas").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_pnt_causas` = " & Set_String_MySql_Id(Id_tipo_pnt_causas, .Cells("ds_tipo_pnt_causas").Value, True) & vbCrLf

                                Query &= ", `id_prj` = " & IIf(Id_Prj > 0, Id_Prj, "NULL") & vbCrLf
                                Query &= ", `sg_prj` = " & Set_String_MySql_Id(Id_Prj, .Cells("sg_prj").Value, True) & vbCrLf
                                Query &= ", `ds_prj` = " & Set_String_MySql_Id(Id_Prj, .Cells("ds_prj").Value, True) & vbCrLf

                                ' Wrapped in quotes here, as in the old loop.
                                Query &= ", `observacao` = '" & Set_String_MySql(.Cells("observacao").Value, True) & "'" & vbCrLf

                                Query &= ", `validacao` = '" & Set_String_MySql(.Cells("validacao").Value, True) & "'" & vbCrLf

                                Query &= ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & vbCrLf
                                Query &= ", `ds_pat` = " & Set_String_MySql_Id(Id_Pat, .Cells("ds_pat").Value, False) & vbCrLf

                                Query &= ", `id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & vbCrLf
                                Query &= ", `modelo` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("modelo").Value, False) & vbCrLf
                                Query &= ", `ordem` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("ordem").Value, False) & vbCrLf
                                Query &= ", `sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("sub_ordem").Value, False) & vbCrLf

                                Query &= ", `id_seq_fatd` = " & IIf(Id_Seq_Fatd > 0, Id_Seq_Fatd, "NULL") & vbCrLf
                                Query &= ", `id_os_fatd` = " & IIf(Id_OS_Fatd > 0, Id_OS_Fatd, "NULL") & vbCrLf
                                Query &= ", `id_sub_os_fatd` = " & IIf(Id_Sub_OS_Fatd > 0, Id_Sub_OS_Fatd, "NULL") & vbCrLf

                                Query &= ", `id_regiao` = " & IIf(Id_Regiao > 0, Id_Regiao, "NULL") & vbCrLf
                                Query &= ", `sg_regiao` = " & Set_String_MySql_Id(Id_Regiao, .Cells("sg_regiao").Value, True) & vbCrLf
                                Query &= ", `ds_regiao` = " & Set_String_MySql_Id(Id_Regiao, .Cells("ds_regiao").Value, True) & vbCrLf

                                Query &= ", `id_tipo_situacao_dmv` = " & IIf(Id_Tipo_Situacao_Dmv > 0, Id_Tipo_Situacao_Dmv, "NULL") & vbCrLf
                                Query &= ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Tipo_Situacao_Dmv, .Cells("sg_tipo_situacao_dmv").Value, True) & vbCrLf
                                Query &= ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Tipo_Situacao_Dmv, .Cells("ds_tipo_situacao_dmv").Value, True) & vbCrLf

                                Query &= ", `id_laudo_almox` = NULL" & vbCrLf
                                Query &= ", `ds_laudo_almox` = ''" & vbCrLf

                                Query &= ", `id_saida_almox` = NULL" & vbCrLf
                                Query &= ", `ds_saida_almox` = ''" & vbCrLf

                                ' Id, code and description of the situation are copied from the
                                ' row; the job batch separately sets the installed status.
                                Query &= ", `id_situacao_segmento_baixa_tensao` = " & IIf(Id_Situacao_Segmento_Baixa_Tensao > 0, Id_Situacao_Segmento_Baixa_Tensao, "NULL") & vbCrLf
                                Query &= ", `sg_situacao_segmento_baixa_tensao` = " & Set_String_MySql_Id(Id_Situacao_Segmento_Baixa_Tensao, .Cells("sg_situacao_segmento_baixa_tensao").Value, True) & vbCrLf
                                Query &= ", `ds_situacao_segmento_baixa_tensao` = " & Set_String_MySql_Id(Id_Situacao_Segmento_Baixa_Tensao, .Cells("ds_situacao_segmento_baixa_tensao").Value, True) & vbCrLf

                                Query &= ", `id_segmento_condutor` = " & IIf(Id_Segmento_Condutor > 0, Id_Segmento_Condutor, "NULL") & vbCrLf
                                Query &= ", `sg_segmento_condutor` = " & Set_String_MySql_Id(Id_Segmento_Condutor, .Cells("sg_segmento_condutor").Value, True) & vbCrLf
                                Query &= ", `ds_segmento_condutor` = " & Set_String_MySql_Id(Id_Segmento_Condutor, .Cells("ds_segmento_condutor").Value, True) & vbCrLf

                                Query &= ", `id_material_almox_fase` = " & IIf(Id_Material_Almox_Fase > 0, Id_Material_Almox_Fase, "NULL") & vbCrLf
                                Query &= ", `ds_material_almox_fase` = " & Set_String_MySql_Id(Id_Material_Almox_Fase, .Cells("ds_material_almox_fase").Value, False) & vbCrLf

                                Query &= ", `id_material_almox_neutro` = " & IIf(Id_Material_Almox_Neutro > 0, Id_Material_Almox_Neutro, "NULL") & vbCrLf
                                Query &= ", `ds_material_almox_neutro` = " & Set_String_MySql_Id(Id_Material_Almox_Neutro, .Cells("ds_material_almox_neutro").Value, False) & vbCrLf

                                ' Measures are written unrounded, as in the old loop.
                                Query &= ", `vl_comprimento` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_comprimento").Value), .Cells("vl_comprimento").Value, 0)) & vbCrLf
                                Query &= ", `vl_comprimento_extra` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_comprimento_extra").Value), .Cells("vl_comprimento_extra").Value, 0)) & vbCrLf
                                Query &= ", `vl_total_comprimento` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)) & vbCrLf
                                Query &= ", `vl_total_kg_fase` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_kg_fase").Value), .Cells("vl_total_kg_fase").Value, 0)) & vbCrLf
                                Query &= ", `vl_total_kg_neutro` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_kg_neutro").Value), .Cells("vl_total_kg_neutro").Value, 0)) & vbCrLf

                                ' Same sentinel test as the old loop: a date is written only when
                                ' it falls after 01/01/1900.
                                Query &= IIf(dt_instalacao.Date > CDate("01/01/1900"), ", `dt_instalacao` = '" & Set_Date_MySql(dt_instalacao, True) & "'" & vbCrLf, "")
                                Query &= IIf(dt_retirado.Date > CDate("01/01/1900"), ", `dt_retirado` = '" & Set_Date_MySql(dt_retirado, True) & "'" & vbCrLf, "")

                                ' Fixed 0 for every new segment row, whatever its desativa cell
                                ' holds.
                                Query &= ", `desativa` = 0" & vbCrLf
                                ' Same non-blank test on validacao as the old loop.
                                Query &= ", `ctrl_par` = " & IIf(.Cells("validacao").Value.Trim.Length > 0, 1, 0) & vbCrLf

                                Query &= ", `padrao` = 0" & vbCrLf
                                Query &= ", `ativo` = 1" & vbCrLf

                                ' Must stay the last part of the statement.
                                Query &= Set_User_Table_Name("", "")

                                Adodb_Connection.Execute(Query)
                                ' Reached only when the old grid wrote no segment row, so this
                                ' row's id becomes the parent for the remaining new rows and for
                                ' the output grid.
                                If Id_Parent = 0 Then
                                    Id_Parent = Get_Last_Insert_ID(CO_Table_Segmento_Baixa_Tensao_Dmv, Integracao.BD_Falcon)
                                    ' Runs once, right after the parent is known. It receives the
                                    ' report table, the new parent id and the comma-led list of
                                    ' report rows written with id_parent 0. When the report grid
                                    ' wrote nothing, the list is the empty string it started as.
                                    Link_Report_Rows(CO_Table_Segmento_Baixa_Tensao_Laudo_Dmv, Id_Parent, Id_Report_Orphans)
                                End If

                                ' Every new segment is queued as installed, dated with its own
                                ' dt_movimento cell.
                                Query_Job &= IIf(Query_Job.Trim.Length > 0, vbCrLf, "") & Get_Query_Job_Upd_Segment_Lower_Voltage(Id_Segmento_Baixa_Tensao, Id_Segment_Lower_Voltage_Situation_Installed, .Cells("dt_movimento").Value)

                            End If
                        End With
                    Next

                End If

            End With

            ' The output grid runs last, so it always sees the final Id_Parent.
            With DataGridView_Owner_Out
                If .Rows.Count > 0 Then
                    For Each _Row_ As DataGridViewRow In .Rows
                        With _Row_
                            ' Output key, re-read for every row.
                            Id_Saida_Almox = IIf(IsNumeric(.Cells("id_saida_almox").Value), .Cells("id_saida_almox").Value, 0)
                            Id_Material = IIf(IsNumeric(.Cells("id_material").Value), .Cells("id_material").Value, 0)
                            Id_Prj = IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0)

                            ' An output row is written only when both its output id and its
                            ' material id are positive.
                            If Id_Saida_Almox > 0 AndAlso Id_Material > 0 Then

                                ' Same backtick handling, applied to the output table name.
                                Query = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Baixa_Tensao_Saida_Dmv.Replace("`", "") & "` SET " & vbCrLf

                                Query &= "  `dt_cadastro` = CURRENT_TIMESTAMP()"
                                Query &= vbCrLf
                                ' Written after both segment loops, so this is 0 only when neither
                                ' segment grid wrote a row. No id is kept here for later linking.
                                Query &= ", `id_parent` = " & Id_Parent & vbCrLf

                                Query &= ", `id_prj` = " & IIf(Id_Prj > 0, Id_Prj, "NULL") & vbCrLf
                                Query &= ", `sg_prj` = " & Set_String_MySql_Id(Id_Prj, .Cells("sg_prj").Value, True) & vbCrLf
                                Query &= ", `ds_prj` = " & Set_String_MySql_Id(Id_Prj, .Cells("ds_prj").Value, True) & vbCrLf

                                ' The output link is stored here rather than on the segment rows,
                                ' which always write it as NULL.
                                Query &= ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & vbCrLf
                                Query &= ", `ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, .Cells("ds_saida_almox").Value, True) & vbCrLf

                                Query &= ", `id_material` = " & IIf(Id_Material > 0, Id_Material, "NULL") & vbCrLf
                                Query &= ", `descricao` = " & Set_String_MySql_Id(Id_Material, .Cells("descricao").Value, True) & vbCrLf
                                Query &= ", `unidade` = " & Set_String_MySql_Id(Id_Material, .Cells("unidade").Value, True) & vbCrLf
                                ' Requested, issued and returned quantities fall back to 0 and are
                                ' written unrounded.
                                Query &= ", `quantidade_requisitada` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_requisitada").Value), .Cells("quantidade_requisitada").Value, 0)) & vbCrLf
                                Query &= ", `quantidade_saida` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_saida").Value), .Cells("quantidade_saida").Value, 0)) & vbCrLf
                                Query &= ", `quantidade_devolvida` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_devolvida").Value), .Cells("quantidade_devolvida").Value, 0)) & vbCrLf

                                ' Same rounding as the report table: the factor and the weight to
                                ' 5 decimals, the length to 2.
                                Query &= ", `vl_fator_conversao` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_fator_conversao").Value), .Cells("vl_fator_conversao").Value, 0)), 5)) & vbCrLf
                                Query &= ", `vl_total_comprimento` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)), 2)) & vbCrLf
                                Query &= ", `vl_total_kg` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_kg").Value), .Cells("vl_total_kg").Value, 0)), 5)) & vbCrLf

                                Query &= ", `padrao` = 0" & vbCrLf
                                Query &= ", `ativo` = 1" & vbCrLf

                                Query &= Set_User_Table_Name("", "")

                                ' Output rows change neither Id_Parent nor the job batch.
                                Adodb_Connection.Execute(Query)

                            End If
                        End With
                    Next

                End If

            End With

            ' The queued status updates run only here, after every insert has succeeded. An
            ' exception in any loop jumps to the Catch first, so this call then leaves the segment
            ' statuses unchanged. When no segment row was written, Query_Job is still an empty
            ' string.
            Execute_Job(Query_Job, CO_Table_Segmento_Baixa_Tensao)

            ' Setting the function name is the success result; it is reached only if Execute_Job
            ' returns without an exception.
            Add_Segment_Lower_Voltage_Dmv = True

        Catch except As Exception
            ' When the connection holds provider errors, the last one in its Errors collection is
            ' shown and ROLLBACK is sent.
            If Adodb_Connection.Errors.Count > 0 Then
                MessageBox.Show("Erro: " & Adodb_Connection.Errors(Adodb_Connection.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Adodb_Connection.Execute("ROLLBACK")
            Else
                ' Without provider errors, only the .NET exception message is shown and no
                ' ROLLBACK is sent, so statements already executed stay as they are.
                MessageBox.Show("Erro: " & except.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' False is returned in both error branches, whatever part of the work had already
            ' reached the server.
            Add_Segment_Lower_Voltage_Dmv = False
        End Try
    End Function

End Module
