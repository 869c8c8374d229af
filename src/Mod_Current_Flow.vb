' Assigns flow-order numbers to network elements kept in MySQL tables. Rows are read into ADODB
' recordsets through Clas_MySQL.Query_Consult, and new sequencia values are written back with SQL
' strings run on the shared Clas_MySQL.Adodb_Connection. For flx_uns, Set_All_Unity_Disconnector
' first fills one row per unit of a feeder; the Cur_Flw routines then number those rows, and
' flx_smt_det detail rows are numbered under their parent unit. The teste_flecha routines clear
' every number, seed the segments that touch one fixed point, and walk outward depth-first through
' shared end points, giving each segment reached a level and a detail number. The flx routines
' with a Try block drop any error without notice, while the teste_flecha walkers show errors in a
' message box.
Imports ADODB
Imports Falcon_Sup
Imports System.Windows.Forms

Public Module Mod_Current_Flow
    ''' <summary>
    ''' Returns the stored sequencia for a feeder's flx_uns rows, with IFNULL turning a null into 0.
    ''' A unit id of 0 or less drops the unit filter, so the lookup covers every unit of the feeder:
    ''' (5, 7, 0) filters on substation 5 and feeder 7 only, while (5, 7, 12) also requires unit 12.
    ''' </summary>
    Private Function Get_Flx_Uns_Sequence(Id_Substation As Double, Id_Feeder As Double, Id_Unity_Disconnector As Double) As Integer
        Return Get_Value_Field_Table("IFNULL(sequencia, 0) sequencia", "flx_uns", "`id_subestacao` = " & Id_Substation & " AND `id_alimentador` = " & Id_Feeder & IIf(Id_Unity_Disconnector > 0, " AND `id_un_seccionador` = " & Id_Unity_Disconnector, ""), 0, Clas_Main.Integracao.BD_Falcon, False, True)
    End Function
    ''' <summary>
    ''' Same lookup against flx_smt_det, keyed by parent unit. A segment id of 0 or less widens the
    ''' filter to every detail row under that unit, which is how Cur_Flw_Uns_Smt reads the unit's
    ''' current number before adding one.
    ''' </summary>
    Private Function Get_Flx_Smt_Sequence(Id_Unity_Disconnector As Double, Id_Segment_Mediun_Voltage As Double) As Integer
        Return Get_Value_Field_Table("IFNULL(sequencia, 0) sequencia", "flx_smt_det", "`id_parent` = " & Id_Unity_Disconnector & IIf(Id_Segment_Mediun_Voltage > 0, " AND `id_segmento_media_tensao` = " & Id_Segment_Mediun_Voltage, ""), 0, Clas_Main.Integracao.BD_Falcon, False, True)
    End Function
    ''' <summary>
    ''' Copies every distinct unit of one feeder from vw_un_seccionador into flx_uns, with its two
    ''' notable points and positions. sequencia is not in the column list, so new rows get the
    ''' column default until a Cur_Flw routine numbers them. A repeat call adds duplicates or fails
    ''' depending on the table's keys, and a failure is discarded.
    ''' </summary>
    Public Sub Set_All_Unity_Disconnector(Id_Substation As Double, Id_Feeder As Double)
        Dim Select_CMD As String = String.Empty

        Try
            Select_CMD = "INSERT INTO `flx_uns` (`id_subestacao`, `id_alimentador`, `id_un_seccionador`, `id_ponto_notavel_1`, `posicao_1`, `id_ponto_notavel_2`, `posicao_2`) " & vbNewLine &
                            "SELECT DISTINCT `id_subestacao`, `id_alimentador`, `id`, `id_ponto_notavel_1`, `posicao_1`, `id_ponto_notavel_2`, `posicao_2` FROM `vw_un_seccionador` WHERE `id_subestacao` = " & Id_Substation & " AND `id_alimentador` = " & Id_Feeder

            Clas_MySQL.Adodb_Connection.Execute(Select_CMD)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes one sequence number to the flx_uns row matched on substation, feeder and unit
    ''' together. If no row matches, nothing changes and no error is raised.
    ''' </summary>
    Public Sub Upd_Flx_Uns(Id_Substation As Double, Id_Feeder As Double, Id_Unity_Disconnector As Double, Sequence As Integer)
        Dim Select_CMD As String = String.Empty

        Try
            Select_CMD = "UPDATE `flx_uns` SET `sequencia` = " & Sequence & vbNewLine &
                            " WHERE `id_subestacao` = " & Id_Substation & vbNewLine &
                            " AND `id_alimentador` = " & Id_Feeder & vbNewLine &
                            " AND `id_un_seccionador` = " & Id_Unity_Disconnector

            Clas_MySQL.Adodb_Connection.Execute(Select_CMD)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a single detail row linking a unit to a parent with a given sequence, and discards
    ''' any failure.
    ''' </summary>
    Public Sub Add_Flx_Uns_Det(Id_Parent As Double, Id_Un_Seccionador As Double, Sequence As Integer)
        Dim Select_CMD As String = String.Empty

        Try
            Select_CMD = "INSERT INTO `flx_uns_det` (`id_parent`, `id_un_seccionador`, `sequencia`) VALUES (" & Id_Parent & "," & Id_Un_Seccionador & "," & Sequence & ")"

            Clas_MySQL.Adodb_Connection.Execute(Select_CMD)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a single parent-to-unit link into flx_uns_all without a sequence, and discards any
    ''' failure.
    ''' </summary>
    Public Sub Add_Flx_Uns_All(Id_Parent As Double, Id_Un_Seccionador As Double)
        Dim Select_CMD As String = String.Empty

        Try
            Select_CMD = "INSERT INTO `flx_uns_all` (`id_parent`, `id_un_seccionador`) VALUES (" & Id_Parent & "," & Id_Un_Seccionador & ")"

            Clas_MySQL.Adodb_Connection.Execute(Select_CMD)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sets sequencia on the flx_smt_det row matched on substation, feeder, parent unit and
    ''' segment, so the four ids passed in must all agree with the stored row.
    ''' </summary>
    Public Sub Upd_Flx_Uns_Smt(Id_Substation As Double, Id_Feeder As Double, Id_Unity_Disconnector As Double, Id_Segment_Mediun_Voltage As Double, Sequence As Integer)
        Dim Select_CMD As String = String.Empty

        Try
            Select_CMD = "UPDATE `flx_smt_det` SET `sequencia` = " & Sequence & vbNewLine &
                            " WHERE `id_subestacao` = " & Id_Substation & vbNewLine &
                            " AND `id_alimentador` = " & Id_Feeder & vbNewLine &
                            " AND `id_parent` = " & Id_Unity_Disconnector & " AND `id_segmento_media_tensao` = " & Id_Segment_Mediun_Voltage

            Clas_MySQL.Adodb_Connection.Execute(Select_CMD)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' For every flx_uns unit, numbers its not-yet-numbered flx_smt_det segments whose second
    ''' notable point is the unit's first notable point. Each segment found gets the unit's current
    ''' detail number plus one, read fresh before each write.
    ''' </summary>
    Public Sub Cur_Flw_Uns_Smt()
        Dim id_subestacao_r As Double = 0
        Dim id_alimentador_r As Double = 0
        Dim id_un_seccionador_r As Double = 0
        Dim id_ponto_notavel_1_r As Double = 0
        Dim id_ponto_notavel_2_r As Double = 0
        Dim sequencia_r As Integer = 0
        Dim id_segmento_media_tensao_r As Double = 0
        Dim Select_CMD As String = String.Empty
        Dim T_Recordset As New Recordset
        Dim T_Recordset_Det As New Recordset

        Try
            ' Sorting by substation, feeder, then unit fixes the order in which units are visited.
            Select_CMD = "SELECT * FROM `flx_uns` ORDER BY `id_subestacao` ASC, `id_alimentador` ASC, `id_un_seccionador` ASC"

            If Clas_MySQL.Query_Consult(Select_CMD, T_Recordset, True, True) Then
                With T_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While Not .EOF
                                id_subestacao_r = IIf(IsDBNull(.Fields("id_subestacao").Value), 0, .Fields("id_subestacao").Value)
                                id_alimentador_r = IIf(IsDBNull(.Fields("id_alimentador").Value), 0, .Fields("id_alimentador").Value)
                                id_un_seccionador_r = IIf(IsDBNull(.Fields("id_un_seccionador").Value), 0, .Fields("id_un_seccionador").Value)
                                id_ponto_notavel_1_r = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0, .Fields("id_ponto_notavel_1").Value)
                                id_ponto_notavel_2_r = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0, .Fields("id_ponto_notavel_2").Value)

                                ' `sequencia IS NULL` keeps segments that already have a number
                                ' from being renumbered when this routine runs again.
                                Select_CMD = "SELECT * FROM `flx_smt_det` WHERE `id_subestacao` = " & id_subestacao_r & " AND `id_alimentador` = " & id_alimentador_r & " AND `id_parent` = " & id_un_seccionador_r & " AND `id_ponto_notavel_2` = " & id_ponto_notavel_1_r & " AND `sequencia` IS NULL"

                                If Clas_MySQL.Query_Consult(Select_CMD, T_Recordset_Det, True, True) Then
                                    With T_Recordset_Det
                                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                                            If .RecordCount > 0 Then
                                                While Not .EOF
                                                    id_segmento_media_tensao_r = IIf(IsDBNull(.Fields("id_segmento_media_tensao").Value), 0, .Fields("id_segmento_media_tensao").Value)
                                                    ' Overwriting the unit's point ids here does not
                                                    ' leak into the next unit, because the outer loop
                                                    ' reads them again from each flx_uns row.
                                                    id_ponto_notavel_1_r = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0, .Fields("id_ponto_notavel_1").Value)
                                                    id_ponto_notavel_2_r = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0, .Fields("id_ponto_notavel_2").Value)

                                                    ' The lookup is scoped to the unit and not to the
                                                    ' segment, so numbers rise per unit. If the unit's
                                                    ' stored value reads back as 3, this segment gets 4,
                                                    ' and the next segment sees the new value.
                                                    sequencia_r = Get_Flx_Smt_Sequence(id_un_seccionador_r, 0) + 1

                                                    Upd_Flx_Uns_Smt(id_subestacao_r, id_alimentador_r, id_un_seccionador_r, id_segmento_media_tensao_r, sequencia_r)

                                                    .MoveNext()
                                                End While
                                            End If
                                        End If
                                    End With
                                End If

                                ' This MoveNext sits outside the inner With, so it advances the
                                ' outer flx_uns recordset to the next unit.
                                .MoveNext()
                            End While
                        End If

                        .Close()
                    End If
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Cur_Flw_Uns_Smt_1(Id_Substation As Double, Id_Feeder As Double, Id_Unity_Disconnector As Double, Id_Segment_Medium_Voltage As Double, Id_Notable_Point As Double, Sequence As Integer)
        Dim id_segmento_media_tensao_r As Double = 0
        Dim id_ponto_notavel_1_r As Double = 0
        Dim id_ponto_notavel_2_r As Double = 0
        Dim sequencia_r As Integer = 0
        Dim Select_CMD As String = String.Empty
        Dim T_Recordset As New Recordset

        Try
            ' The `IN(id_ponto_notavel_1, id_ponto_notavel_2)` test matches segments touching the
            ' given point at either end. The segment itself is excluded, as are segments already
            ' numbered.
            Select_CMD = "SELECT * FROM `flx_smt_det` WHERE `id_subestacao` = " & Id_Substation & " AND `id_alimentador` = " & Id_Feeder & " AND `id_parent` = " & Id_Unity_Disconnector & " AND " & Id_Notable_Point & " IN(`id_ponto_notavel_1`, `id_ponto_notavel_2`) AND `id_segmento_media_tensao` <> " & Id_Segment_Medium_Voltage & " AND `sequencia` IS NULL"

            If Clas_MySQL.Query_Consult(Select_CMD, T_Recordset, True, True) Then
                With T_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While Not .EOF
                                id_segmento_media_tensao_r = IIf(IsDBNull(.Fields("id_segmento_media_tensao").Value), 0, .Fields("id_segmento_media_tensao").Value)
                                id_ponto_notavel_1_r = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0, .Fields("id_ponto_notavel_1").Value)
                                id_ponto_notavel_2_r = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0, .Fields("id_ponto_notavel_2").Value)

                                sequencia_r = Get_Flx_Smt_Sequence(Id_Unity_Disconnector, 0) + 1

                                .MoveNext()
                            End While
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Gives each feeder's own unit in flx_uns the number that the feeder-wide lookup returns, plus
    ''' one. Because the lookup passes unit 0, it reads across all of the feeder's units rather than
    ''' the unit being written.
    ''' </summary>
    Public Sub Cur_Flw()
        Dim id_alimentador_r As Double = 0
        Dim id_subestacao_r As Double = 0
        Dim id_un_seccionador_r As Double = 0
        Dim id_ponto_notavel_r As Double = 0
        Dim sequencia_r As Integer = 0
        Dim Select_CMD As String = String.Empty
        Dim T_Recordset As New Recordset

        Try
            ' Reads every feeder row, and numbers each feeder's own unit below.
            Select_CMD = "SELECT `id`, `id_subestacao`, `id_un_seccionador`, `id_ponto_notavel` FROM `alimentador`"

            If Clas_MySQL.Query_Consult(Select_CMD, T_Recordset, True, True) Then
                With T_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While Not .EOF
                                id_alimentador_r = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                id_subestacao_r = IIf(IsDBNull(.Fields("id_subestacao").Value), 0, .Fields("id_subestacao").Value)
                                id_un_seccionador_r = IIf(IsDBNull(.Fields("id_un_seccionador").Value), 0, .Fields("id_un_seccionador").Value)
                                id_ponto_notavel_r = IIf(IsDBNull(.Fields("id_ponto_notavel").Value), 0, .Fields("id_ponto_notavel").Value)

                                ' Example: if the feeder's flx_uns sequencia reads back as null,
                                ' IFNULL gives 0, so the unit is written as 1.
                                sequencia_r = Get_Flx_Uns_Sequence(id_subestacao_r, id_alimentador_r, 0) + 1

                                Upd_Flx_Uns(id_subestacao_r, id_alimentador_r, id_un_seccionador_r, sequencia_r)

                                .MoveNext()
                            End While
                        End If

                        .Close()
                    End If
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Cur_Flw_Smt(Id_Substation As Double, Id_Feeder As Double, Id_Unity_Disconnector As Double, Id_Segment_Mediun_Voltage As Double)
        Dim Select_CMD As String = String.Empty
        Dim T_Recordset As New Recordset

        Try
            Select_CMD = "SELECT * FROM `flx_smt` WHERE `id_subestacao` = " & Id_Substation & " AND `id_alimentador` = " & Id_Feeder & " AND `id_un_seccionador` = " & Id_Unity_Disconnector
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Increments the sequencia of every flx_uns row of one feeder by one. The unit argument does
    ''' not enter the query, so every unit of the feeder changes.
    ''' </summary>
    Public Sub Cur_Flw_Uns(Id_Substation As Double, Id_Feeder As Double, Id_Unity_Disconnector As Double)
        Dim id_subestacao_r As Double = 0
        Dim id_alimentador_r As Double = 0
        Dim id_un_seccionador_r As Double = 0
        Dim id_ponto_notavel_1_r As Double = 0
        Dim id_ponto_notavel_2_r As Double = 0
        Dim sequencia_r As Integer = 0
        Dim Select_CMD As String = String.Empty
        Dim T_Recordset As New Recordset

        Try
            ' Only substation and feeder filter the rows, so all of that feeder's units are read
            ' in one pass.
            Select_CMD = "SELECT * FROM `flx_uns` WHERE `id_subestacao` = " & Id_Substation & "  AND `id_alimentador` = " & Id_Feeder

            If Clas_MySQL.Query_Consult(Select_CMD, T_Recordset, True, True) Then
                With T_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While Not .EOF
                                id_subestacao_r = IIf(IsDBNull(.Fields("id_subestacao").Value), 0, .Fields("id_subestacao").Value)
                                id_alimentador_r = IIf(IsDBNull(.Fields("id_alimentador").Value), 0, .Fields("id_alimentador").Value)
                                id_un_seccionador_r = IIf(IsDBNull(.Fields("id_un_seccionador").Value), 0, .Fields("id_un_seccionador").Value)
                                id_ponto_notavel_1_r = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0, .Fields("id_ponto_notavel_1").Value)
                                id_ponto_notavel_2_r = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0, .Fields("id_ponto_notavel_2").Value)

                                ' Each row's new value comes from its own stored value: null
                                ' counts as 0 and becomes 1, and 4 becomes 5. CDbl then CInt bring
                                ' the field value to an Integer.
                                sequencia_r = CInt(CDbl(IIf(IsDBNull(.Fields("sequencia").Value), 0, .Fields("sequencia").Value)) + 1)

                                Upd_Flx_Uns(id_subestacao_r, id_alimentador_r, id_un_seccionador_r, sequencia_r)

                                .MoveNext()
                            End While
                        End If

                        .Close()
                    End If
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' For each feeder, finds the medium-voltage segments that share its unit and whose second
    ''' notable point is the feeder's notable point, then makes sure that unit has a number in
    ''' flx_uns.
    ''' </summary>
    Public Sub Cur_Flow_Feeder()
        Dim id_alimentador_r As Double = 0
        Dim id_subestacao_r As Double = 0
        Dim id_un_seccionador_r As Double = 0
        Dim id_ponto_notavel_1_r As Double = 0
        Dim id_ponto_notavel_2_r As Double = 0
        Dim id_segmento_media_tensao_r As Double = 0
        Dim sequencia_r As Integer = 0
        Dim Select_CMD As String = String.Empty
        Dim T_Recordset As New Recordset

        Try
            ' The implicit join on substation, feeder id, notable point and unit ties each segment
            ' to the feeder row it starts from. A feeder with no such segment is skipped.
            Select_CMD = "SELECT `t2`.`id`, `t2`.`id_alimentador`, `t2`.`id_subestacao`, `t2`.`id_un_seccionador`, `t2`.`id_ponto_notavel_1`, `t2`.`id_ponto_notavel_2`" & vbNewLine &
                            "FROM `alimentador` `t1`, `vw_segmento_media_tensao` `t2`" & vbNewLine &
                            "WHERE `t2`.`id_subestacao` = `t1`.`id_subestacao` " & vbNewLine &
                            "AND `t2`.`id_alimentador` = `t1`.`id` " & vbNewLine &
                            "AND `t2`.`id_ponto_notavel_2` = `t1`.`id_ponto_notavel`" & vbNewLine &
                            "AND `t2`.`id_un_seccionador` = `t1`.`id_un_seccionador`"

            If Clas_MySQL.Query_Consult(Select_CMD, T_Recordset, True, True) Then
                With T_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While Not .EOF
                                id_segmento_media_tensao_r = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                id_alimentador_r = IIf(IsDBNull(.Fields("id_alimentador").Value), 0, .Fields("id_alimentador").Value)
                                id_subestacao_r = IIf(IsDBNull(.Fields("id_subestacao").Value), 0, .Fields("id_subestacao").Value)
                                id_un_seccionador_r = IIf(IsDBNull(.Fields("id_un_seccionador").Value), 0, .Fields("id_un_seccionador").Value)
                                id_ponto_notavel_1_r = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0, .Fields("id_ponto_notavel_1").Value)
                                id_ponto_notavel_2_r = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0, .Fields("id_ponto_notavel_2").Value)

                                ' Reads the unit's own number, because the unit id is passed and
                                ' so the filter includes it.
                                sequencia_r = Get_Flx_Uns_Sequence(id_subestacao_r, id_alimentador_r, id_un_seccionador_r)

                                ' An unnumbered unit, null or 0 after IFNULL, starts at 1000. A
                                ' unit already at 3 keeps 3, which the next line writes back
                                ' unchanged.
                                If sequencia_r = 0 Then sequencia_r = 1000

                                Upd_Flx_Uns(id_subestacao_r, id_alimentador_r, id_un_seccionador_r, sequencia_r)

                                .MoveNext()
                            End While
                        End If

                        .Close()
                    End If
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Cur_Flow_Smt_1(Id_Segment_Mediun_Voltage As Double, Id_Subestation As Double, Id_Feeder As Double, Id_Unity_Disconnector As Double, Id_Ponto_Notavel_1 As Double, Id_Ponto_Notavel_2 As Double, Sequence_Parent As Integer)
        Dim id_segmento_media_tensao_r As Double = 0
        Dim id_un_seccionador_r As Double = 0
        Dim id_ponto_notavel_1_r As Double = 0
        Dim id_ponto_notavel_2_r As Double = 0
        Dim Select_CMD As String = String.Empty
        Dim T_Recordset As New Recordset

        Try
            ' Selects segments of one feeder that share an end point with the given pair in either
            ' orientation, joining the two OR groups.
            Select_CMD = "SELECT `id`, `id_un_seccionador`, `id_ponto_notavel_1`, `id_ponto_notavel_2`" & vbNewLine &
                            " FROM `vw_segmento_media_tensao`" & vbNewLine &
                            " WHERE `id_subestacao` = " & Id_Subestation & vbNewLine &
                            " AND `id_alimentador` = " & Id_Feeder & vbNewLine &
                            " AND ((`id_ponto_notavel_2` = " & Id_Ponto_Notavel_1 & " OR `id_ponto_notavel_1` = " & Id_Ponto_Notavel_2 & ") OR " & vbNewLine &
                            "(`id_ponto_notavel_1` = " & Id_Ponto_Notavel_1 & " OR `id_ponto_notavel_2` = " & Id_Ponto_Notavel_2 & ")" & vbNewLine &
                            ")"

            If Clas_MySQL.Query_Consult(Select_CMD, T_Recordset, True, True) Then
                With T_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While Not .EOF
                                id_segmento_media_tensao_r = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                                id_un_seccionador_r = IIf(IsDBNull(.Fields("id_un_seccionador").Value), 0, .Fields("id_un_seccionador").Value)
                                id_ponto_notavel_1_r = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0, .Fields("id_ponto_notavel_1").Value)
                                id_ponto_notavel_2_r = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0, .Fields("id_ponto_notavel_2").Value)

                                .MoveNext()
                            End While
                        End If

                        .Close()
                    End If
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the level and detail numbers to every teste_flecha row of one segment. This routine
    ''' has no Try block, so an error reaches the caller's handler.
    ''' </summary>
    Public Sub Teste_Flecha_Update(Id_Segmento_Media_Tensao As Double, Sequencia As Integer, Sequencia_Det As Integer)
        Dim Select_CMD As String = "UPDATE `teste_flecha` SET `sequencia` = " & Sequencia & ", `sequencia_det` = " & Sequencia_Det & " WHERE `id_segmento_media_tensao` = " & Id_Segmento_Media_Tensao

        Clas_MySQL.Adodb_Connection.Execute(Select_CMD)
    End Sub
    ''' <summary>
    ''' Recursive depth-first step from one segment. It finds the neighbours that share an end point
    ''' and are not fully numbered, writes each neighbour's number at the given level, then recurses
    ''' from that neighbour one level higher. The optional unit filter applies only when a value
    ''' above 0 is passed, and the recursive calls below omit it, so the walk searches across all
    ''' units.
    ''' </summary>
    Public Sub Teste_Flecha_2(id_ponto_notavel_1 As Double, id_ponto_notavel_2 As Double, id_segmento_media_tensao As Double, sequencia As Integer, Optional id_un_seccionador As Double = 0)
        Dim id_segmento_media_tensao_r As Double = 0
        Dim id_ponto_notavel_1_r As Double = 0
        Dim id_ponto_notavel_2_r As Double = 0
        Dim posicao_1_r As Integer = 0
        Dim posicao_2_r As Integer = 0
        Dim sequencia_r As Integer = 0
        Dim sequencia_det As Integer = 0
        Dim id_un_seccionador_r As Double = 0
        Dim Select_CMD As String = ""
        Dim T_Recordset As New Recordset

        Try
            ' AND binds tighter than OR, so the parentheses keep the two point tests together
            ' before the segment exclusion and the null check are applied.
            Select_CMD = "SELECT * " & vbNewLine &
                            "FROM `teste_flecha` " & vbNewLine &
                            "WHERE (`id_ponto_notavel_2` = " & id_ponto_notavel_1 & vbNewLine &
                            " OR `id_ponto_notavel_1` = " & id_ponto_notavel_2 & ")" & vbNewLine &
                            " AND `id_segmento_media_tensao` <> " & id_segmento_media_tensao & vbNewLine &
                            " AND (`sequencia` IS NULL OR `sequencia_det` IS NULL)" & IIf(id_un_seccionador > 0, " AND `id_un_seccionador` = " & id_un_seccionador, "")

            If Clas_MySQL.Query_Consult(Select_CMD, T_Recordset, True, True) Then
                With T_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While Not .EOF
                                id_segmento_media_tensao_r = IIf(IsDBNull(.Fields("id_segmento_media_tensao").Value), 0, .Fields("id_segmento_media_tensao").Value)
                                id_un_seccionador_r = IIf(IsDBNull(.Fields("id_un_seccionador").Value), 0, .Fields("id_un_seccionador").Value)
                                id_ponto_notavel_1_r = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0, .Fields("id_ponto_notavel_1").Value)
                                posicao_1_r = IIf(IsDBNull(.Fields("posicao_1").Value), 0, .Fields("posicao_1").Value)
                                id_ponto_notavel_2_r = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0, .Fields("id_ponto_notavel_2").Value)
                                posicao_2_r = IIf(IsDBNull(.Fields("posicao_2").Value), 0, .Fields("posicao_2").Value)

                                ' A neighbour that a deeper call numbered after this recordset was
                                ' read is skipped, so it is neither written again nor walked twice.
                                Dim Numbered As New ADODB.Command With {.ActiveConnection = Clas_MySQL.Adodb_Connection, .CommandText = "SELECT 1 FROM `teste_flecha` WHERE `id_segmento_media_tensao` = ? AND `sequencia` IS NOT NULL AND `sequencia_det` IS NOT NULL"}
                                Numbered.Parameters.Append(Numbered.CreateParameter(Value:=id_segmento_media_tensao_r))
                                If Numbered.Execute().RecordCount > 0 Then
                                    .MoveNext()
                                    Continue While
                                End If

                                ' The detail number counts neighbours inside one unit at one
                                ' level. If unit 12 already holds level 2 rows with detail 1 and
                                ' 2, this neighbour gets (2, 3).
                                sequencia_det = CInt(Get_Value_Field_Table("MAX(IFNULL(`sequencia_det`,0))", "`teste_flecha`", "`id_un_seccionador` = " & id_un_seccionador_r & " AND `sequencia` = " & sequencia, 0, Clas_Main.Integracao.BD_Falcon, False, True) + 1)

                                Teste_Flecha_Update(id_segmento_media_tensao_r, sequencia, sequencia_det)

                                ' Read after the update, so the maximum includes the number just
                                ' written. The neighbour's own neighbours get a level one above
                                ' the highest in its unit, which is at least sequencia + 1.
                                sequencia_r = CInt(Get_Value_Field_Table("MAX(IFNULL(`sequencia`,0))", "`teste_flecha`", "`id_un_seccionador` = " & id_un_seccionador_r, 0, Clas_Main.Integracao.BD_Falcon, False, True) + 1)

                                ' Two calls with the end points swapped make the query match rows
                                ' touching either end: (p1, p2) finds rows whose point 2 is p1 or
                                ' whose point 1 is p2, and (p2, p1) covers the other two pairings.
                                ' Rows numbered by the first call are filtered out of the second
                                ' by the null check.
                                Teste_Flecha_2(id_ponto_notavel_1_r, id_ponto_notavel_2_r, id_segmento_media_tensao_r, sequencia_r)
                                Teste_Flecha_2(id_ponto_notavel_2_r, id_ponto_notavel_1_r, id_segmento_media_tensao_r, sequencia_r)

                                .MoveNext()
                            End While
                        End If

                        .Close()
                    End If
                End With
            End If
        Catch ex As Exception
            ' Shows the last ADODB connection error when there is one, otherwise the .NET message.
            ' Because each recursion level has its own handler, a failure deep in the walk is
            ' shown there, and the caller's loop carries on with its next row.
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        Finally
            ' Only drops the reference; Close runs only when the loop finishes without an
            ' exception.
            T_Recordset = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Starts the teste_flecha walk from the fixed point held in id_entrada and renumbers the whole
    ''' table on each run.
    ''' </summary>
    Public Sub Teste_Flecha_1()
        Dim id_segmento_media_tensao_r As Double = 0
        Dim id_ponto_notavel_1_r As Double = 0
        Dim posicao_1_r As Integer = 0
        Dim id_ponto_notavel_2_r As Double = 0
        Dim posicao_2_r As Integer = 0
        Dim id_entrada As Double = 13005
        Dim Select_CMD As String = ""
        Dim T_Recordset As New Recordset

        Try
            ' Clearing both columns across the table first is what lets the walk's IS NULL filters
            ' find every segment again.
            Clas_MySQL.Adodb_Connection.Execute("UPDATE `teste_flecha` SET `sequencia` = NULL, `sequencia_det` = NULL")

            ' Every segment with id_entrada at either end is a starting segment.
            Select_CMD = "SELECT * FROM `teste_flecha` WHERE " & id_entrada & " IN(`id_ponto_notavel_1`, `id_ponto_notavel_2`)"

            If Clas_MySQL.Query_Consult(Select_CMD, T_Recordset, True, True) Then
                With T_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While Not .EOF
                                id_segmento_media_tensao_r = IIf(IsDBNull(.Fields("id_segmento_media_tensao").Value), 0, .Fields("id_segmento_media_tensao").Value)
                                id_ponto_notavel_1_r = IIf(IsDBNull(.Fields("id_ponto_notavel_1").Value), 0, .Fields("id_ponto_notavel_1").Value)
                                posicao_1_r = IIf(IsDBNull(.Fields("posicao_1").Value), 0, .Fields("posicao_1").Value)
                                id_ponto_notavel_2_r = IIf(IsDBNull(.Fields("id_ponto_notavel_2").Value), 0, .Fields("id_ponto_notavel_2").Value)
                                posicao_2_r = IIf(IsDBNull(.Fields("posicao_2").Value), 0, .Fields("posicao_2").Value)

                                ' Each starting segment gets level 1, detail 1. Tracing one start
                                ' S0 in unit U: a neighbour in U then gets level 1 with detail 2,
                                ' and that neighbour's own neighbours get level 2 and upward.
                                Teste_Flecha_Update(id_segmento_media_tensao_r, 1, 1)
                                ' Each IIf returns the row's own point id: when it differs from
                                ' id_entrada it is passed as is, and when it equals id_entrada
                                ' that same value is passed. The walk therefore starts from the
                                ' segment's two real end points.
                                Teste_Flecha_2(IIf(id_ponto_notavel_1_r <> id_entrada, id_ponto_notavel_1_r, id_entrada), IIf(id_ponto_notavel_2_r <> id_entrada, id_ponto_notavel_2_r, id_entrada), id_segmento_media_tensao_r, 1)

                                .MoveNext()
                            End While
                        End If

                        .Close()
                    End If
                End With
            End If
        Catch ex As Exception
            With Clas_MySQL.Adodb_Connection
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Erro: " & ex.Message, Clas_Main.Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        Finally
            T_Recordset = Nothing
        End Try
    End Sub
End Module
