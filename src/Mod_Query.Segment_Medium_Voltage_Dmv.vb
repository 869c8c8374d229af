' Saves one medium-voltage segment movement as a group of database rows taken from four grids:
' segments removed, material reports, segments added and material exits, handled in that fixed
' order. Each grid row that passes its guard becomes one INSERT, built as text and executed at
' once on Adodb_Connection. All rows of the group carry the same parent id, Id_Dmv, which is the
' auto-increment id of the first segment row saved, so that first row itself keeps id_parent 0.
' Report rows saved before any parent exists are remembered and passed to Link_Report_Rows once
' the first added segment row supplies the id. Every saved segment row also appends an update
' query to Query_Job, and that batch goes to Execute_Job only after all inserts ran without an
' exception.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Imports Falcon_Dic.Clas_Objetos

Partial Public Module Mod_Query

#Region "Jobs"

    ''' <summary>
    ''' Adicionando o DMV do Segmento de Média Tensão.
    ''' </summary>
    Function Add_Segment_Medium_Voltage_Dmv(ByRef DataGridView_Owner_New As DataGridView _
                                      , ByRef DataGridView_Owner_Old As DataGridView _
                                      , ByRef DataGridView_Owner_Report As DataGridView _
                                      , ByRef DataGridView_Owner_Out As DataGridView) As Boolean

        ' One Try covers all four grids and the job call. The first exception stops the remaining
        ' rows and skips Execute_Job, and inserts already sent by then have been executed.
        Try

            ' Rebuilt for every row: the INSERT line assigns it with "=", and each column after
            ' that appends with "&=".
            Dim Sql As String = String.Empty
            ' Parent id shared by every row of this call, where 0 means no segment row has been
            ' saved yet. It is set once, from the first segment row inserted in either the removed
            ' or the added grid, and is not changed after that.
            Dim Id_Dmv As Double = 0.0
            ' Ids of report rows stored while Id_Dmv was still 0, each after a comma.
            Dim Id_Report_Orphans As String = String.Empty
            ' Each Id_ variable below is overwritten for every row that passes its guard, so no
            ' value from an earlier row reaches a later insert. Id_Projeto and Id_Material_Origem
            ' are shared by the report and exit loops in the same way.
            Dim Id_Tipo_Ponto_Movimento As Long = 0
            Dim Id_Segmento_Media_Tensao As Double = 0.0
            Dim Id_Tipo_Equipamento_Movimento As Long = 0
            Dim Id_Tipo_Ponto_Causas As Long = 0
            Dim Id_Tipo_Motivo_Movimento As Long = 0
            Dim Id_Tipo_Ponto_Movimento_Classe As Long = 0
            Dim Id_Laudo_Almox As Double = 0.0
            Dim Id_Projeto As Double = 0.0
            Dim Id_Material_Almox_Fase As Double = 0.0
            Dim Id_Material_Almox_Neutro As Double = 0.0
            Dim Id_Pat As Double = 0.0
            Dim Id_Pat_Det As Double = 0.0
            Dim Id_Seq_Fatd As Double = 0.0
            Dim Id_Os_Fatd As Double = 0.0
            ' Filled through CInt, so a cell value outside the Integer range raises
            ' OverflowException and ends in the Catch block.
            Dim Id_Sub_Os_Fatd As Integer = 0
            Dim Id_Regiao As Long = 0
            Dim Id_Tipo_Situacao_Dmv As Long = 0
            Dim Id_Situacao_Segmento_Media_Tensao As Double = 0
            Dim Id_Segmento_Condutor As Double = 0
            ' Nothing for a Date is DateTime.MinValue. Each row replaces it with the cell date or
            ' the 1900-01-01 marker before the value is read.
            Dim Dt_Instalado As Date = Nothing
            Dim Dt_Retirado As Date = Nothing
            ' Only picks the situation sent to the job for a removed row. The desativa column
            ' itself is written from the cell on a separate line.
            Dim Desativa As Boolean = False
            Dim Id_Material_Origem As Double = 0.0
            ' Used only by the exit grid. The segment inserts write a literal NULL for
            ' id_saida_almox instead.
            Dim Id_Saida_Almox As Double = 0.0

            '
            ' Adicionando o Jobs
            ' 
            Dim Query_Job As String = String.Empty

            '
            ' Pontos Removidos
            ' 
            With DataGridView_Owner_Old

                ' An empty grid skips the whole block. Id_Dmv then stays 0, and the parent role
                ' passes to the first added segment row.
                If .Rows.Count > 0 Then

                    ' Preenchendo as variáveis com os valores da grid
                    For Each __Row As DataGridViewRow In .Rows

                        With __Row

                            ' VB's IsNumeric gives False for Nothing or blank text, so a blank
                            ' row, such as a grid's uncommitted new row, yields 0 and is skipped
                            ' by the guard below. IIf is an ordinary function that evaluates both
                            ' arguments, so the cell is read either way.
                            Id_Segmento_Media_Tensao = CDbl(IIf(IsNumeric(.Cells("id_segmento_media_tensao").Value), .Cells("id_segmento_media_tensao").Value, 0))

                            ' Rows without a segment id produce neither an insert nor a job entry,
                            ' whatever their other cells hold.
                            If Id_Segmento_Media_Tensao > 0 Then

                                ' Every lookup id falls back to 0 when its cell is blank or
                                ' non-numeric. A 0 is later written as SQL NULL, and its sg/ds
                                ' text goes through Set_String_MySql_Id with that same 0 id.
                                Id_Tipo_Ponto_Movimento = CLng(IIf(IsNumeric(.Cells("id_tipo_pnt_movimento").Value), .Cells("id_tipo_pnt_movimento").Value, 0))
                                Id_Tipo_Ponto_Causas = CLng(IIf(IsNumeric(.Cells("id_tipo_pnt_causas").Value), .Cells("id_tipo_pnt_causas").Value, 0))
                                Id_Tipo_Ponto_Movimento_Classe = CLng(IIf(IsNumeric(.Cells("id_tipo_pnt_mov_clas").Value), .Cells("id_tipo_pnt_mov_clas").Value, 0))
                                Id_Tipo_Equipamento_Movimento = CLng(IIf(IsNumeric(.Cells("id_tipo_eq_movimento").Value), .Cells("id_tipo_eq_movimento").Value, 0))
                                Id_Tipo_Motivo_Movimento = CLng(IIf(IsNumeric(.Cells("id_tipo_motivo_movimento").Value), .Cells("id_tipo_motivo_movimento").Value, 0))
                                Id_Material_Almox_Fase = CDbl(IIf(IsNumeric(.Cells("id_material_almox_fase").Value), .Cells("id_material_almox_fase").Value, 0))
                                Id_Material_Almox_Neutro = CDbl(IIf(IsNumeric(.Cells("id_material_almox_neutro").Value), .Cells("id_material_almox_neutro").Value, 0))
                                Id_Projeto = CDbl(IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0))
                                Id_Pat = CDbl(IIf(IsNumeric(.Cells("id_pat").Value), .Cells("id_pat").Value, 0))
                                Id_Pat_Det = CDbl(IIf(IsNumeric(.Cells("id_pat_det").Value), .Cells("id_pat_det").Value, 0))
                                Id_Seq_Fatd = CDbl(IIf(IsNumeric(.Cells("id_seq_fatd").Value), .Cells("id_seq_fatd").Value, 0))
                                Id_Os_Fatd = CDbl(IIf(IsNumeric(.Cells("id_os_fatd").Value), .Cells("id_os_fatd").Value, 0))
                                ' CInt rounds to the nearest whole number, and a value above
                                ' Integer.MaxValue throws.
                                Id_Sub_Os_Fatd = CInt(IIf(IsNumeric(.Cells("id_sub_os_fatd").Value), .Cells("id_sub_os_fatd").Value, 0))
                                Id_Regiao = CLng(IIf(IsNumeric(.Cells("id_regiao").Value), .Cells("id_regiao").Value, 0))
                                Id_Tipo_Situacao_Dmv = CLng(IIf(IsNumeric(.Cells("id_tipo_situacao_dmv").Value), .Cells("id_tipo_situacao_dmv").Value, 0))
                                ' Converted through CLng before being stored in a Double, so a
                                ' fractional value becomes whole using banker's rounding: 7.5
                                ' gives 8 and 6.5 gives 6.
                                Id_Situacao_Segmento_Media_Tensao = CLng(IIf(IsNumeric(.Cells("id_situacao_segmento_media_tensao").Value), .Cells("id_situacao_segmento_media_tensao").Value, 0))
                                Id_Segmento_Condutor = CLng(IIf(IsNumeric(.Cells("id_segmento_condutor").Value), .Cells("id_segmento_condutor").Value, 0))
                                ' A missing or non-date cell becomes 1900-01-01. Day and month are
                                ' both 1, so the text parses to the same date under day-first or
                                ' month-first cultures. The later column lines test against this
                                ' marker.
                                Dt_Instalado = CDate(IIf(IsDate(.Cells("dt_instalacao").Value), .Cells("dt_instalacao").Value, "01/01/1900"))
                                Dt_Retirado = CDate(IIf(IsDate(.Cells("dt_retirado").Value), .Cells("dt_retirado").Value, "01/01/1900"))
                                ' True only when the cell equals 1 under late-bound comparison.
                                ' This chooses the Deactive situation for the job instead of
                                ' Retired.
                                Desativa = CBool(IIf(.Cells("desativa").Value = 1, True, False))

                                ' Backticks are stripped from the configured database and table
                                ' names before they are wrapped in backticks. Uses MySQL's INSERT
                                ' ... SET form. id_parent receives Id_Dmv as it stands, so the
                                ' first segment row of the call stores 0 there.
                                Sql = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Media_Tensao_Dmv.Replace("`", "") & "` SET " & vbCrLf
                                ' The first assignment has no comma, and every following line
                                ' starts with ", ", so this line must stay first.
                                Sql &= "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf

                                '
                                ' Campo Código PAI.
                                '
                                Sql &= ", `id_parent` = " & Id_Dmv & vbCrLf

                                ' The guard above ensures this id is positive, so the NULL branch
                                ' does not occur here. A whole Double concatenates without
                                ' decimals: 1234.0 becomes "1234".
                                Sql &= ", `id_segmento_media_tensao` = " & IIf(Id_Segmento_Media_Tensao > 0, Id_Segmento_Media_Tensao, "NULL") & vbCrLf
                                ' The id is passed along with its sg/ds text so the helper can
                                ' base its output on it. The trailing flag is True for code and
                                ' description pairs and False for the pat, model, order and
                                ' material descriptions.
                                Sql &= ", `sg_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Segmento_Media_Tensao, .Cells("sg_segmento_media_tensao").Value, True) & vbCrLf
                                Sql &= ", `ds_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Segmento_Media_Tensao, .Cells("ds_segmento_media_tensao").Value, True) & vbCrLf

                                ' Cast with CDate and no IsDate check. An empty or non-date
                                ' movement cell raises an exception and sends control to Catch.
                                ' The same cell later dates the job entry.
                                Sql &= ", `dt_movimento` = '" & Set_Date_MySql(CDate(.Cells("dt_movimento").Value), True) & "'" & vbCrLf

                                ' Each lookup is stored as a triple of id, sg and ds columns,
                                ' taken from the same row, with the id written as NULL when it is
                                ' 0.
                                Sql &= ", `id_tipo_eq_movimento` = " & IIf(Id_Tipo_Equipamento_Movimento > 0, Id_Tipo_Equipamento_Movimento, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Equipamento_Movimento, .Cells("sg_tipo_eq_movimento").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Equipamento_Movimento, .Cells("ds_tipo_eq_movimento").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_motivo_movimento` = " & IIf(Id_Tipo_Motivo_Movimento > 0, Id_Tipo_Motivo_Movimento, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Tipo_Motivo_Movimento, .Cells("sg_tipo_motivo_movimento").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Tipo_Motivo_Movimento, .Cells("ds_tipo_motivo_movimento").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_pnt_movimento` = " & IIf(Id_Tipo_Ponto_Movimento > 0, Id_Tipo_Ponto_Movimento, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_pnt_movimento` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Movimento, .Cells("sg_tipo_pnt_movimento").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_pnt_movimento` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Movimento, .Cells("ds_tipo_pnt_movimento").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_pnt_mov_clas` = " & IIf(Id_Tipo_Ponto_Movimento_Classe > 0, Id_Tipo_Ponto_Movimento_Classe, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_pnt_mov_clas` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Movimento_Classe, .Cells("sg_tipo_pnt_mov_clas").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_pnt_mov_clas` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Movimento_Classe, .Cells("ds_tipo_pnt_mov_clas").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_pnt_causas` = " & IIf(Id_Tipo_Ponto_Causas > 0, Id_Tipo_Ponto_Causas, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_pnt_causas` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Causas, .Cells("sg_tipo_pnt_causas").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_pnt_causas` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Causas, .Cells("ds_tipo_pnt_causas").Value, True) & vbCrLf

                                Sql &= ", `id_prj` = " & IIf(Id_Projeto > 0, Id_Projeto, "NULL") & vbCrLf
                                Sql &= ", `sg_prj` = " & Set_String_MySql_Id(Id_Projeto, .Cells("sg_prj").Value, True) & vbCrLf
                                Sql &= ", `ds_prj` = " & Set_String_MySql_Id(Id_Projeto, .Cells("ds_prj").Value, True) & vbCrLf

                                ' The Set_String_MySql result is wrapped in quotes on this line.
                                ' Set_String_MySql_Id results on the other lines are concatenated
                                ' without added quotes.
                                Sql &= ", `observacao` = '" & Set_String_MySql(.Cells("observacao").Value, True) & "'" & vbCrLf
                                Sql &= ", `validacao` = '" & Set_String_MySql(.Cells("validacao").Value, True) & "'" & vbCrLf

                                ' Only the description follows the pat id. The detail id below
                                ' carries model, order and sub-order text.
                                Sql &= ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & vbCrLf
                                Sql &= ", `ds_pat` = " & Set_String_MySql_Id(Id_Pat, .Cells("ds_pat").Value, False) & vbCrLf

                                Sql &= ", `id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & vbCrLf
                                Sql &= ", `modelo` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("modelo").Value, False) & vbCrLf
                                Sql &= ", `ordem` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("ordem").Value, False) & vbCrLf
                                Sql &= ", `sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("sub_ordem").Value, False) & vbCrLf

                                ' These three billing ids have no text columns. Each becomes NULL
                                ' when 0 or blank.
                                Sql &= ", `id_seq_fatd` = " & IIf(Id_Seq_Fatd > 0, Id_Seq_Fatd, "NULL") & vbCrLf
                                Sql &= ", `id_os_fatd` = " & IIf(Id_Os_Fatd > 0, Id_Os_Fatd, "NULL") & vbCrLf
                                Sql &= ", `id_sub_os_fatd` = " & IIf(Id_Sub_Os_Fatd > 0, Id_Sub_Os_Fatd, "NULL") & vbCrLf

                                Sql &= ", `id_regiao` = " & IIf(Id_Regiao > 0, Id_Regiao, "NULL") & vbCrLf
                                Sql &= ", `sg_regiao` = " & Set_String_MySql_Id(Id_Regiao, .Cells("sg_regiao").Value, True) & vbCrLf
                                Sql &= ", `ds_regiao` = " & Set_String_MySql_Id(Id_Regiao, .Cells("ds_regiao").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_situacao_dmv` = " & IIf(Id_Tipo_Situacao_Dmv > 0, Id_Tipo_Situacao_Dmv, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Tipo_Situacao_Dmv, .Cells("sg_tipo_situacao_dmv").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Tipo_Situacao_Dmv, .Cells("ds_tipo_situacao_dmv").Value, True) & vbCrLf

                                ' Segment rows always clear the report and exit references. Those
                                ' values are stored in the separate report and exit tables written
                                ' further down.
                                Sql &= ", `id_laudo_almox` = NULL" & vbCrLf
                                Sql &= ", `ds_laudo_almox` = ''" & vbCrLf
                                Sql &= ", `id_saida_almox` = NULL" & vbCrLf
                                Sql &= ", `ds_saida_almox` = ''" & vbCrLf

                                Sql &= ", `id_situacao_segmento_media_tensao` = " & IIf(Id_Situacao_Segmento_Media_Tensao > 0, Id_Situacao_Segmento_Media_Tensao, "NULL") & vbCrLf
                                Sql &= ", `sg_situacao_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Situacao_Segmento_Media_Tensao, .Cells("sg_situacao_segmento_media_tensao").Value, True) & vbCrLf
                                Sql &= ", `ds_situacao_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Situacao_Segmento_Media_Tensao, .Cells("ds_situacao_segmento_media_tensao").Value, True) & vbCrLf

                                Sql &= ", `id_segmento_condutor` = " & IIf(Id_Segmento_Condutor > 0, Id_Segmento_Condutor, "NULL") & vbCrLf
                                Sql &= ", `sg_segmento_condutor` = " & Set_String_MySql_Id(Id_Segmento_Condutor, .Cells("sg_segmento_condutor").Value, True) & vbCrLf
                                Sql &= ", `ds_segmento_condutor` = " & Set_String_MySql_Id(Id_Segmento_Condutor, .Cells("ds_segmento_condutor").Value, True) & vbCrLf

                                Sql &= ", `id_material_almox_fase` = " & IIf(Id_Material_Almox_Fase > 0, Id_Material_Almox_Fase, "NULL") & vbCrLf
                                Sql &= ", `ds_material_almox_fase` = " & Set_String_MySql_Id(Id_Material_Almox_Fase, .Cells("ds_material_almox_fase").Value, False) & vbCrLf

                                Sql &= ", `id_material_almox_neutro` = " & IIf(Id_Material_Almox_Neutro > 0, Id_Material_Almox_Neutro, "NULL") & vbCrLf
                                Sql &= ", `ds_material_almox_neutro` = " & Set_String_MySql_Id(Id_Material_Almox_Neutro, .Cells("ds_material_almox_neutro").Value, False) & vbCrLf

                                ' Non-numeric lengths and weights are written as 0, not NULL,
                                ' unlike the ids above.
                                Sql &= ", `vl_comprimento` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_comprimento").Value), .Cells("vl_comprimento").Value, 0)) & vbCrLf
                                Sql &= ", `vl_comprimento_extra` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_comprimento_extra").Value), .Cells("vl_comprimento_extra").Value, 0)) & vbCrLf
                                Sql &= ", `vl_total_comprimento` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)) & vbCrLf

                                Sql &= ", `vl_total_kg_fase` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_kg_fase").Value), .Cells("vl_total_kg_fase").Value, 0)) & vbCrLf
                                Sql &= ", `vl_total_kg_neutro` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_kg_neutro").Value), .Cells("vl_total_kg_neutro").Value, 0)) & vbCrLf

                                ' A date equal to or before the 1900-01-01 marker leaves the
                                ' column out of the INSERT entirely, so the table's own default
                                ' applies. The string on the right is converted to a Date for the
                                ' comparison.
                                Sql &= IIf(Dt_Instalado.Date > "01/01/1900", ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Instalado, True) & "'" & vbCrLf, "")
                                Sql &= IIf(Dt_Retirado.Date > "01/01/1900", ", `dt_retirado` = '" & Set_Date_MySql(Dt_Retirado, True) & "'" & vbCrLf, "")
                                ' Written from CBool of the cell, so any nonzero value stores 1.
                                ' Desativa, which picks the job situation, is True only for
                                ' exactly 1: a cell of 2 stores desativa 1 but sends Retired.
                                Sql &= ", `desativa` = " & IIf(CBool(.Cells("desativa").Value), 1, 0) & vbCrLf

                                ' 1 when validacao has text after trimming. The late-bound Trim
                                ' needs a string in the cell, and an empty cell makes the call
                                ' throw, which ends in Catch.
                                Sql &= ", `ctrl_par` = " & IIf(.Cells("validacao").Value.Trim.Length > 0, 1, 0) & vbCrLf
                                ' Every row of this group is written as non-default and active.
                                Sql &= ", `padrao` = 0" & vbCrLf
                                Sql &= ", `ativo` = 1" & vbCrLf

                                '
                                ' Usuários
                                '
                                Sql &= Set_User_Table_Name("", "")

                                '
                                ' Inserindo os dados no BD.
                                ' 
                                Adodb_Connection.Execute(Sql)

                                '
                                ' Preenchendo o CODIGO PAI.
                                '
                                If Id_Dmv = 0 Then
                                    ' Read right after this row's insert, so the id is the first
                                    ' saved segment row's own id. Every later segment, report and
                                    ' exit row uses it as id_parent.
                                    Id_Dmv = Get_Last_Insert_ID(CO_Table_Segmento_Media_Tensao_Dmv, Integracao.BD_Falcon)
                                End If

                                '
                                ' Preenchendo o Query_Job
                                '
                                Query_Job &= IIf(Query_Job.Trim.Length > 0, vbCrLf, "") & Get_Query_Job_Upd_Segment_Medium_Voltage(Id_Segmento_Media_Tensao _
                                               , CLng(IIf(Desativa, Id_Segment_Medium_Voltage_Situation_Deactive, _
                                                    Id_Segment_Medium_Voltage_Situation_Retired)) _
                                               , CDate(.Cells("dt_movimento").Value))

                            End If

                        End With

                    Next

                End If

            End With

            '
            ' Pontos Com Laudos!!!!
            ' 
            With DataGridView_Owner_Report

                ' Report rows are saved after the removed segments, so they already have a parent
                ' when that grid saved at least one row.
                If .Rows.Count > 0 Then

                    ' Preenchendo as variáveis com os valores da grid
                    For Each __Row As DataGridViewRow In .Rows

                        With __Row

                            ' Each report row supplies the report id, the source material and the
                            ' project. All three are reassigned on every row before the guard.
                            Id_Laudo_Almox = CDbl(IIf(IsNumeric(.Cells("id_laudo_almox").Value), .Cells("id_laudo_almox").Value, 0))
                            Id_Material_Origem = CDbl(IIf(IsNumeric(.Cells("id_material_origem").Value), .Cells("id_material_origem").Value, 0))
                            ' Reuses the variable from the segment loop. The value is taken fresh
                            ' from this row.
                            Id_Projeto = CDbl(IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0))

                            ' Both the report id and the source material must be positive. A row
                            ' with only one of them is skipped silently.
                            If Id_Laudo_Almox > 0 AndAlso Id_Material_Origem > 0 Then

                                ' Goes to the report table. id_parent is Id_Dmv as it stands, so 0
                                ' is stored when no removed segment was saved; the id is then
                                ' collected after the Execute call.
                                Sql = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Media_Tensao_Laudo_Dmv.Replace("`", "") & "` SET " & vbCrLf
                                Sql &= "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf

                                '
                                ' Campo Código PAI.
                                '
                                Sql &= ", `id_parent` = " & Id_Dmv & vbCrLf

                                ' The project may be absent: 0 or a blank cell is written as NULL.
                                Sql &= ", `id_prj` = " & IIf(Id_Projeto > 0, Id_Projeto, "NULL") & vbCrLf
                                Sql &= ", `sg_prj` = " & Set_String_MySql_Id(Id_Projeto, .Cells("sg_prj").Value, True) & vbCrLf
                                Sql &= ", `ds_prj` = " & Set_String_MySql_Id(Id_Projeto, .Cells("ds_prj").Value, True) & vbCrLf

                                ' The guard above makes both ids positive here, so these IIf calls
                                ' always take the id branch.
                                Sql &= ", `id_laudo_almox` = " & IIf(Id_Laudo_Almox > 0, Id_Laudo_Almox, "NULL") & vbCrLf
                                Sql &= ", `ds_laudo_almox` = " & Set_String_MySql_Id(Id_Laudo_Almox, .Cells("ds_laudo_almox").Value, True) & vbCrLf

                                Sql &= ", `id_material_origem` = " & IIf(Id_Material_Origem > 0, Id_Material_Origem, "NULL") & vbCrLf
                                ' All source and destination text columns, including destino and
                                ' the two almox columns, are passed with Id_Material_Origem as
                                ' their id.
                                Sql &= ", `descr_material_origem` = " & Set_String_MySql_Id(Id_Material_Origem, .Cells("descr_material_origem").Value, True) & vbCrLf
                                Sql &= ", `unidade_origem` = " & Set_String_MySql_Id(Id_Material_Origem, .Cells("unidade_origem").Value, True) & vbCrLf
                                ' Source and destination quantities are stored as given, with
                                ' non-numeric cells written as 0. The code does not compare them
                                ' to each other.
                                Sql &= ", `quantidade_origem` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_origem").Value), .Cells("quantidade_origem").Value, 0)) & vbCrLf
                                Sql &= ", `almox_origem` = " & Set_String_MySql_Id(Id_Material_Origem, .Cells("almox_origem").Value, True) & vbCrLf

                                Sql &= ", `destino` = " & Set_String_MySql_Id(Id_Material_Origem, .Cells("destino").Value, True) & vbCrLf
                                Sql &= ", `unidade_destino` = " & Set_String_MySql_Id(Id_Material_Origem, .Cells("unidade_destino").Value, True) & vbCrLf
                                Sql &= ", `quantidade_destino` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_destino").Value), .Cells("quantidade_destino").Value, 0)) & vbCrLf
                                Sql &= ", `almox_destino` = " & Set_String_MySql_Id(Id_Material_Origem, .Cells("almox_destino").Value, True) & vbCrLf

                                ' The conversion factor and total weight keep 5 decimals and the
                                ' total length keeps 2. A length of 12.3456 is stored as 12.35,
                                ' and a factor of 0.1234567 as 0.12346.
                                Sql &= ", `vl_fator_conversao` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_fator_conversao").Value), .Cells("vl_fator_conversao").Value, 0)), 5)) & vbCrLf

                                Sql &= ", `vl_total_comprimento` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)), 2)) & vbCrLf
                                Sql &= ", `vl_total_kg` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_kg").Value), .Cells("vl_total_kg").Value, 0)), 5)) & vbCrLf

                                ' The same constant flags as the segment rows.
                                Sql &= ", `padrao` = 0" & vbCrLf
                                Sql &= ", `ativo` = 1" & vbCrLf

                                '
                                ' Usuários
                                '
                                Sql &= Set_User_Table_Name("", "")

                                '
                                ' Inserindo os dados no BD.
                                ' 
                                Adodb_Connection.Execute(Sql)
                                ' Stored before any parent existed: linked by the first new segment row.
                                If Id_Dmv = 0 Then Id_Report_Orphans &= "," & Get_Last_Insert_ID(CO_Table_Segmento_Media_Tensao_Laudo_Dmv, Integracao.BD_Falcon)

                            End If

                        End With

                    Next
                End If

            End With

            '
            ' Pontos Adicionados
            ' 
            With DataGridView_Owner_New
                ' Added segments come after the report grid. This lets the first of them adopt any
                ' report rows stored while Id_Dmv was still 0.
                If .Rows.Count > 0 Then

                    ' Preenchendo as variáveis com os valores da grid
                    For Each __Row As DataGridViewRow In .Rows

                        With __Row

                            ' Same guard as the removed grid: a blank or non-numeric segment id
                            ' skips the row.
                            Id_Segmento_Media_Tensao = CDbl(IIf(IsNumeric(.Cells("id_segmento_media_tensao").Value), .Cells("id_segmento_media_tensao").Value, 0))

                            If Id_Segmento_Media_Tensao > 0 Then

                                ' Reads the same columns as the removed grid, so both grids need
                                ' the same column names or a missing column throws.
                                Id_Tipo_Ponto_Movimento = CLng(IIf(IsNumeric(.Cells("id_tipo_pnt_movimento").Value), .Cells("id_tipo_pnt_movimento").Value, 0))
                                Id_Tipo_Ponto_Causas = CLng(IIf(IsNumeric(.Cells("id_tipo_pnt_causas").Value), .Cells("id_tipo_pnt_causas").Value, 0))
                                Id_Tipo_Ponto_Movimento_Classe = CLng(IIf(IsNumeric(.Cells("id_tipo_pnt_mov_clas").Value), .Cells("id_tipo_pnt_mov_clas").Value, 0))
                                Id_Tipo_Equipamento_Movimento = CLng(IIf(IsNumeric(.Cells("id_tipo_eq_movimento").Value), .Cells("id_tipo_eq_movimento").Value, 0))
                                Id_Tipo_Motivo_Movimento = CLng(IIf(IsNumeric(.Cells("id_tipo_motivo_movimento").Value), .Cells("id_tipo_motivo_movimento").Value, 0))
                                Id_Material_Almox_Fase = CDbl(IIf(IsNumeric(.Cells("id_material_almox_fase").Value), .Cells("id_material_almox_fase").Value, 0))
                                Id_Material_Almox_Neutro = CDbl(IIf(IsNumeric(.Cells("id_material_almox_neutro").Value), .Cells("id_material_almox_neutro").Value, 0))
                                Id_Projeto = CDbl(IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0))
                                Id_Pat = CDbl(IIf(IsNumeric(.Cells("id_pat").Value), .Cells("id_pat").Value, 0))
                                Id_Pat_Det = CDbl(IIf(IsNumeric(.Cells("id_pat_det").Value), .Cells("id_pat_det").Value, 0))
                                Id_Seq_Fatd = CDbl(IIf(IsNumeric(.Cells("id_seq_fatd").Value), .Cells("id_seq_fatd").Value, 0))
                                Id_Os_Fatd = CDbl(IIf(IsNumeric(.Cells("id_os_fatd").Value), .Cells("id_os_fatd").Value, 0))
                                Id_Sub_Os_Fatd = CInt(IIf(IsNumeric(.Cells("id_sub_os_fatd").Value), .Cells("id_sub_os_fatd").Value, 0))
                                Id_Regiao = CLng(IIf(IsNumeric(.Cells("id_regiao").Value), .Cells("id_regiao").Value, 0))
                                Id_Tipo_Situacao_Dmv = CLng(IIf(IsNumeric(.Cells("id_tipo_situacao_dmv").Value), .Cells("id_tipo_situacao_dmv").Value, 0))
                                Id_Situacao_Segmento_Media_Tensao = CLng(IIf(IsNumeric(.Cells("id_situacao_segmento_media_tensao").Value), .Cells("id_situacao_segmento_media_tensao").Value, 0))
                                Id_Segmento_Condutor = CLng(IIf(IsNumeric(.Cells("id_segmento_condutor").Value), .Cells("id_segmento_condutor").Value, 0))
                                Dt_Instalado = CDate(IIf(IsDate(.Cells("dt_instalacao").Value), .Cells("dt_instalacao").Value, "01/01/1900"))
                                Dt_Retirado = CDate(IIf(IsDate(.Cells("dt_retirado").Value), .Cells("dt_retirado").Value, "01/01/1900"))
                                ' Added rows are never deactivated, whatever the grid holds in its
                                ' desativa cell.
                                Desativa = False

                                ' Writes to the same table as the removed segments, so removed and
                                ' added segments of one call share a single parent.
                                Sql = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Media_Tensao_Dmv.Replace("`", "") & "` SET " & vbCrLf
                                Sql &= "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf

                                '
                                ' Campo Código PAI.
                                '
                                Sql &= ", `id_parent` = " & Id_Dmv & vbCrLf

                                Sql &= ", `id_segmento_media_tensao` = " & IIf(Id_Segmento_Media_Tensao > 0, Id_Segmento_Media_Tensao, "NULL") & vbCrLf
                                Sql &= ", `sg_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Segmento_Media_Tensao, .Cells("sg_segmento_media_tensao").Value, True) & vbCrLf
                                Sql &= ", `ds_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Segmento_Media_Tensao, .Cells("ds_segmento_media_tensao").Value, True) & vbCrLf

                                ' Same unchecked CDate as the removed grid. This cell also dates
                                ' the Installed job entry.
                                Sql &= ", `dt_movimento` = '" & Set_Date_MySql(CDate(.Cells("dt_movimento").Value), True) & "'" & vbCrLf

                                Sql &= ", `id_tipo_eq_movimento` = " & IIf(Id_Tipo_Equipamento_Movimento > 0, Id_Tipo_Equipamento_Movimento, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Equipamento_Movimento, .Cells("sg_tipo_eq_movimento").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_eq_movimento` = " & Set_String_MySql_Id(Id_Tipo_Equipamento_Movimento, .Cells("ds_tipo_eq_movimento").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_motivo_movimento` = " & IIf(Id_Tipo_Motivo_Movimento > 0, Id_Tipo_Motivo_Movimento, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Tipo_Motivo_Movimento, .Cells("sg_tipo_motivo_movimento").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_motivo_movimento` = " & Set_String_MySql_Id(Id_Tipo_Motivo_Movimento, .Cells("ds_tipo_motivo_movimento").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_pnt_movimento` = " & IIf(Id_Tipo_Ponto_Movimento > 0, Id_Tipo_Ponto_Movimento, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_pnt_movimento` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Movimento, .Cells("sg_tipo_pnt_movimento").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_pnt_movimento` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Movimento, .Cells("ds_tipo_pnt_movimento").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_pnt_mov_clas` = " & IIf(Id_Tipo_Ponto_Movimento_Classe > 0, Id_Tipo_Ponto_Movimento_Classe, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_pnt_mov_clas` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Movimento_Classe, .Cells("sg_tipo_pnt_mov_clas").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_pnt_mov_clas` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Movimento_Classe, .Cells("ds_tipo_pnt_mov_clas").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_pnt_causas` = " & IIf(Id_Tipo_Ponto_Causas > 0, Id_Tipo_Ponto_Causas, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_pnt_causas` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Causas, .Cells("sg_tipo_pnt_causas").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_pnt_causas` = " & Set_String_MySql_Id(Id_Tipo_Ponto_Causas, .Cells("ds_tipo_pnt_causas").Value, True) & vbCrLf

                                Sql &= ", `id_prj` = " & IIf(Id_Projeto > 0, Id_Projeto, "NULL") & vbCrLf
                                Sql &= ", `sg_prj` = " & Set_String_MySql_Id(Id_Projeto, .Cells("sg_prj").Value, True) & vbCrLf
                                Sql &= ", `ds_prj` = " & Set_String_MySql_Id(Id_Projeto, .Cells("ds_prj").Value, True) & vbCrLf

                                Sql &= ", `observacao` = '" & Set_String_MySql(.Cells("observacao").Value, True) & "'" & vbCrLf
                                Sql &= ", `validacao` = '" & Set_String_MySql(.Cells("validacao").Value, True) & "'" & vbCrLf

                                Sql &= ", `id_pat` = " & IIf(Id_Pat > 0, Id_Pat, "NULL") & vbCrLf
                                Sql &= ", `ds_pat` = " & Set_String_MySql_Id(Id_Pat, .Cells("ds_pat").Value, False) & vbCrLf

                                Sql &= ", `id_pat_det` = " & IIf(Id_Pat_Det > 0, Id_Pat_Det, "NULL") & vbCrLf
                                Sql &= ", `modelo` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("modelo").Value, False) & vbCrLf
                                Sql &= ", `ordem` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("ordem").Value, False) & vbCrLf
                                Sql &= ", `sub_ordem` = " & Set_String_MySql_Id(Id_Pat_Det, .Cells("sub_ordem").Value, False) & vbCrLf

                                Sql &= ", `id_seq_fatd` = " & IIf(Id_Seq_Fatd > 0, Id_Seq_Fatd, "NULL") & vbCrLf
                                Sql &= ", `id_os_fatd` = " & IIf(Id_Os_Fatd > 0, Id_Os_Fatd, "NULL") & vbCrLf
                                Sql &= ", `id_sub_os_fatd` = " & IIf(Id_Sub_Os_Fatd > 0, Id_Sub_Os_Fatd, "NULL") & vbCrLf

                                Sql &= ", `id_regiao` = " & IIf(Id_Regiao > 0, Id_Regiao, "NULL") & vbCrLf
                                Sql &= ", `sg_regiao` = " & Set_String_MySql_Id(Id_Regiao, .Cells("sg_regiao").Value, True) & vbCrLf
                                Sql &= ", `ds_regiao` = " & Set_String_MySql_Id(Id_Regiao, .Cells("ds_regiao").Value, True) & vbCrLf

                                Sql &= ", `id_tipo_situacao_dmv` = " & IIf(Id_Tipo_Situacao_Dmv > 0, Id_Tipo_Situacao_Dmv, "NULL") & vbCrLf
                                Sql &= ", `sg_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Tipo_Situacao_Dmv, .Cells("sg_tipo_situacao_dmv").Value, True) & vbCrLf
                                Sql &= ", `ds_tipo_situacao_dmv` = " & Set_String_MySql_Id(Id_Tipo_Situacao_Dmv, .Cells("ds_tipo_situacao_dmv").Value, True) & vbCrLf

                                ' Cleared here too: report and exit data are stored only in their
                                ' own tables.
                                Sql &= ", `id_laudo_almox` = NULL" & vbCrLf
                                Sql &= ", `ds_laudo_almox` = ''" & vbCrLf
                                Sql &= ", `id_saida_almox` = NULL" & vbCrLf
                                Sql &= ", `ds_saida_almox` = ''" & vbCrLf

                                Sql &= ", `id_situacao_segmento_media_tensao` = " & IIf(Id_Situacao_Segmento_Media_Tensao > 0, Id_Situacao_Segmento_Media_Tensao, "NULL") & vbCrLf
                                Sql &= ", `sg_situacao_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Situacao_Segmento_Media_Tensao, .Cells("sg_situacao_segmento_media_tensao").Value, True) & vbCrLf
                                Sql &= ", `ds_situacao_segmento_media_tensao` = " & Set_String_MySql_Id(Id_Situacao_Segmento_Media_Tensao, .Cells("ds_situacao_segmento_media_tensao").Value, True) & vbCrLf

                                Sql &= ", `id_segmento_condutor` = " & IIf(Id_Segmento_Condutor > 0, Id_Segmento_Condutor, "NULL") & vbCrLf
                                Sql &= ", `sg_segmento_condutor` = " & Set_String_MySql_Id(Id_Segmento_Condutor, .Cells("sg_segmento_condutor").Value, True) & vbCrLf
                                Sql &= ", `ds_segmento_condutor` = " & Set_String_MySql_Id(Id_Segmento_Condutor, .Cells("ds_segmento_condutor").Value, True) & vbCrLf

                                Sql &= ", `id_material_almox_fase` = " & IIf(Id_Material_Almox_Fase > 0, Id_Material_Almox_Fase, "NULL") & vbCrLf
                                Sql &= ", `ds_material_almox_fase` = " & Set_String_MySql_Id(Id_Material_Almox_Fase, .Cells("ds_material_almox_fase").Value, False) & vbCrLf

                                Sql &= ", `id_material_almox_neutro` = " & IIf(Id_Material_Almox_Neutro > 0, Id_Material_Almox_Neutro, "NULL") & vbCrLf
                                Sql &= ", `ds_material_almox_neutro` = " & Set_String_MySql_Id(Id_Material_Almox_Neutro, .Cells("ds_material_almox_neutro").Value, False) & vbCrLf

                                Sql &= ", `vl_comprimento` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_comprimento").Value), .Cells("vl_comprimento").Value, 0)) & vbCrLf
                                Sql &= ", `vl_comprimento_extra` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_comprimento_extra").Value), .Cells("vl_comprimento_extra").Value, 0)) & vbCrLf
                                Sql &= ", `vl_total_comprimento` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)) & vbCrLf

                                Sql &= ", `vl_total_kg_fase` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_kg_fase").Value), .Cells("vl_total_kg_fase").Value, 0)) & vbCrLf
                                Sql &= ", `vl_total_kg_neutro` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("vl_total_kg_neutro").Value), .Cells("vl_total_kg_neutro").Value, 0)) & vbCrLf

                                ' The same 1900-01-01 marker rule: a missing date omits the
                                ' column.
                                Sql &= IIf(Dt_Instalado.Date > "01/01/1900", ", `dt_instalacao` = '" & Set_Date_MySql(Dt_Instalado, True) & "'" & vbCrLf, "")
                                Sql &= IIf(Dt_Retirado.Date > "01/01/1900", ", `dt_retirado` = '" & Set_Date_MySql(Dt_Retirado, True) & "'" & vbCrLf, "")

                                ' A fixed 0, independent of the desativa cell.
                                Sql &= ", `desativa` = 0" & vbCrLf
                                ' The same rule as removed rows: 1 only when validacao has text
                                ' after trimming.
                                Sql &= ", `ctrl_par` = " & IIf(.Cells("validacao").Value.Trim.Length > 0, 1, 0) & vbCrLf
                                Sql &= ", `padrao` = 0" & vbCrLf
                                Sql &= ", `ativo` = 1" & vbCrLf

                                '
                                ' Usuários
                                '
                                Sql &= Set_User_Table_Name("", "")

                                '
                                ' Inserindo os dados no BD.
                                ' 
                                Adodb_Connection.Execute(Sql)

                                '
                                ' Preenchendo o CODIGO PAI.
                                '
                                If Id_Dmv = 0 Then
                                    ' When the removed grid saved nothing, the first new segment
                                    ' row becomes the parent, also of the report rows saved before.
                                    Id_Dmv = Get_Last_Insert_ID(CO_Table_Segmento_Media_Tensao_Dmv, Integracao.BD_Falcon)
                                    ' Reached once, only when the removed grid saved nothing. It
                                    ' receives the comma-led id list, such as ",12,13", or an
                                    ' empty string when no report row was saved before. If the
                                    ' removed grid had supplied a parent, report rows already got
                                    ' it, so the list stays empty.
                                    Link_Report_Rows(CO_Table_Segmento_Media_Tensao_Laudo_Dmv, Id_Dmv, Id_Report_Orphans)
                                End If

                                '
                                ' Preenchendo o Query_Job
                                '
                                Query_Job &= IIf(Query_Job.Trim.Length > 0, vbCrLf, "") _
                                          & Get_Query_Job_Upd_Segment_Medium_Voltage(Id_Segmento_Media_Tensao _
                                             , Id_Segment_Medium_Voltage_Situation_Installed, CDate(.Cells("dt_movimento").Value))

                            End If

                        End With

                    Next
                End If
            End With

            '
            ' Pontos Saídas de Materiais!!!!
            ' 
            With DataGridView_Owner_Out
                ' Exit rows come last, after both segment grids, so Id_Dmv is 0 here only when
                ' neither grid saved a segment row.
                If .Rows.Count > 0 Then

                    ' Preenchendo as variáveis com os valores da grid
                    For Each __Row As DataGridViewRow In .Rows

                        With __Row

                            ' Read from id_saida_almox and id_material. The second lands in
                            ' Id_Material_Origem, the variable the report loop used for
                            ' id_material_origem.
                            Id_Saida_Almox = CDbl(IIf(IsNumeric(.Cells("id_saida_almox").Value), .Cells("id_saida_almox").Value, 0))
                            Id_Material_Origem = CDbl(IIf(IsNumeric(.Cells("id_material").Value), .Cells("id_material").Value, 0))
                            Id_Projeto = CDbl(IIf(IsNumeric(.Cells("id_prj").Value), .Cells("id_prj").Value, 0))

                            ' Both the exit id and the material must be positive, or the row is
                            ' skipped.
                            If Id_Saida_Almox > 0 AndAlso Id_Material_Origem > 0 Then
                                '
                                ' INSERT
                                '
                                Sql = "INSERT INTO `" & Integracao.BD_Falcon.Replace("`", "") & "`.`" & CO_Table_Segmento_Media_Tensao_Saida_Dmv.Replace("`", "") & "` SET " & vbCrLf
                                ' id_parent is Id_Dmv as it stands. Exit rows saved with 0 are not
                                ' collected for later linking, unlike report rows.
                                Sql &= "  `dt_cadastro` = CURRENT_TIMESTAMP()" & vbCrLf

                                '
                                ' Campo Código PAI.
                                '
                                Sql &= ", `id_parent` = " & Id_Dmv & vbCrLf

                                ' The project is written as NULL when 0 or blank, with its code
                                ' and text passed alongside.
                                Sql &= ", `id_prj` = " & IIf(Id_Projeto > 0, Id_Projeto, "NULL") & vbCrLf
                                Sql &= ", `sg_prj` = " & Set_String_MySql_Id(Id_Projeto, .Cells("sg_prj").Value, True) & vbCrLf
                                Sql &= ", `ds_prj` = " & Set_String_MySql_Id(Id_Projeto, .Cells("ds_prj").Value, True) & vbCrLf

                                ' Always positive here because of the guard, so the NULL branch
                                ' does not occur.
                                Sql &= ", `id_saida_almox` = " & IIf(Id_Saida_Almox > 0, Id_Saida_Almox, "NULL") & vbCrLf
                                Sql &= ", `ds_saida_almox` = " & Set_String_MySql_Id(Id_Saida_Almox, .Cells("ds_saida_almox").Value, True) & vbCrLf

                                Sql &= ", `id_material` = " & IIf(Id_Material_Origem > 0, Id_Material_Origem, "NULL") & vbCrLf
                                ' Description and unit are passed with the material id, as the
                                ' report loop does for its source material.
                                Sql &= ", `descricao` = " & Set_String_MySql_Id(Id_Material_Origem, .Cells("descricao").Value, True) & vbCrLf
                                Sql &= ", `unidade` = " & Set_String_MySql_Id(Id_Material_Origem, .Cells("unidade").Value, True) & vbCrLf
                                ' Requested, issued and returned quantities are stored
                                ' independently, with non-numeric cells written as 0. No relation
                                ' between them is checked.
                                Sql &= ", `quantidade_requisitada` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_requisitada").Value), .Cells("quantidade_requisitada").Value, 0)) & vbCrLf
                                Sql &= ", `quantidade_saida` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_saida").Value), .Cells("quantidade_saida").Value, 0)) & vbCrLf
                                Sql &= ", `quantidade_devolvida` = " & Set_Double_MySql(IIf(IsNumeric(.Cells("quantidade_devolvida").Value), .Cells("quantidade_devolvida").Value, 0)) & vbCrLf

                                ' The same rounding as the report rows: 5 decimals for the factor
                                ' and the weight, 2 for the length.
                                Sql &= ", `vl_fator_conversao` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_fator_conversao").Value), .Cells("vl_fator_conversao").Value, 0)), 5)) & vbCrLf

                                Sql &= ", `vl_total_comprimento` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_comprimento").Value), .Cells("vl_total_comprimento").Value, 0)), 2)) & vbCrLf
                                Sql &= ", `vl_total_kg` = " & Set_Double_MySql(Math.Round(CDbl(IIf(IsNumeric(.Cells("vl_total_kg").Value), .Cells("vl_total_kg").Value, 0)), 5)) & vbCrLf

                                ' The same constant flags as the other inserts.
                                Sql &= ", `padrao` = 0" & vbCrLf
                                Sql &= ", `ativo` = 1" & vbCrLf

                                '
                                ' Usuários
                                '
                                Sql &= Set_User_Table_Name("", "")

                                '
                                ' Inserindo os dados no BD.
                                ' 
                                Adodb_Connection.Execute(Sql)

                            End If

                        End With

                    Next
                End If
            End With

            ' Runs only after every grid was saved. Query_Job holds one update per saved segment
            ' row, joined by line breaks: removed rows get Deactive or Retired, added rows get
            ' Installed, each dated by its dt_movimento cell. Two rows give "q1" & vbCrLf & "q2",
            ' and it is passed even when empty.
            Execute_Job(Query_Job, CO_Table_Segmento_Media_Tensao)

            ' True means every insert and the job call finished without an exception.
            Return True


        Catch ex As Exception
            ' Both message branches use the system message box title and an error icon.
            With Adodb_Connection

                ' Provider errors collected on the ADO connection take priority over the .NET
                ' exception text.
                If .Errors.Count > 0 Then
                    ' Shows the last entry of the Errors collection, then sends ROLLBACK on the
                    ' same connection.
                    MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Desfaz qualquer alteração ocorrida.
                    .Execute("ROLLBACK")
                Else
                    ' For exceptions the connection did not record, such as cast or late-binding
                    ' failures from cells, only the message is shown and no ROLLBACK is sent.
                    MessageBox.Show("Erro: " & ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If


            End With

            ' The caller receives False after the message was already shown, and this function
            ' does not rethrow the exception.
            Return False

        End Try

    End Function

#End Region

End Module
