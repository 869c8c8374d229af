''' <summary>
''' Keeps an in-memory list of team/collaborator pairs loaded from the database.
''' Init_Equipe_Colaborador replaces the public list with whatever Carrega_Equipe_Colaborador
''' returns. That function runs one SELECT through the shared MySQL helper and maps each record into
''' a Clas_Equipe_Colaborador.
''' </summary>
Public Module Mod_Equipe_Colaborador

    '/// Data_Tables
    Public Dados_Equipe_Colaborador As New List(Of Clas_Equipe_Colaborador)

    Public Sub Init_Equipe_Colaborador()

        ' The cast works because the loader builds a List. If the load throws, the loader returns
        ' Nothing, and the public list becomes Nothing rather than empty.
        Dados_Equipe_Colaborador = CType(Carrega_Equipe_Colaborador(), List(Of Clas_Equipe_Colaborador))

    End Sub

    Private Function Carrega_Equipe_Colaborador() As IEnumerable(Of Clas_Equipe_Colaborador)

        Dim Id_Equipe As Double = 0.0R
        Dim Id_Colaborador As Double = 0.0R
        Dim Sg_Colaborador As String = ""
        Dim Ds_Colaborador As String = ""

        Dim One_Registro As New List(Of Clas_Equipe_Colaborador)
        Dim SQL As String = ""

        Dim RecordSet As New ADODB.Recordset

        Try

            ' The database and table names come from shared settings and are concatenated into the
            ' statement unquoted.
            SQL = "SELECT `id_equipe`, `id_colaborador`, `sg_colaborador`, `ds_colaborador`" & _
                  " FROM " & Falcon_Sup.Clas_Main.Integracao.BD_Falcon & "." & Clas_Pad_Pesq.istrTabela_Equipe_Col

            If Falcon_Sup.Clas_MySQL.Query_Consult(SQL, RecordSet, True, True) Then

                With RecordSet

                    ' Rows are read only when the helper left the recordset open. A query with no
                    ' rows still yields an empty list.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then

                        If .RecordCount > 0 Then

                            Do While .EOF = False

                                ' Null fields become 0 for the numeric ids and "" for the text
                                ' fields, so a row is never skipped for missing values.
                                Id_Equipe = CDbl(IIf(IsDBNull(.Fields("id_equipe").Value), 0, .Fields("id_equipe").Value))
                                Id_Colaborador = CDbl(IIf(IsDBNull(.Fields("id_colaborador").Value), 0, .Fields("id_colaborador").Value))
                                Sg_Colaborador = CStr(IIf(IsDBNull(.Fields("sg_colaborador").Value), "", .Fields("sg_colaborador").Value))
                                Ds_Colaborador = CStr(IIf(IsDBNull(.Fields("ds_colaborador").Value), "", .Fields("ds_colaborador").Value))

                                One_Registro.Add(New Clas_Equipe_Colaborador(Id_Equipe, Id_Colaborador, Sg_Colaborador, Ds_Colaborador))

                                .MoveNext()

                            Loop

                        End If

                        .Close()

                    End If

                End With

            End If

            Carrega_Equipe_Colaborador = One_Registro

        Catch ex As Exception
            Carrega_Equipe_Colaborador = Nothing
        Finally
            ' This runs on success and on failure, dropping the recordset reference. The recordset
            ' itself is closed only inside the open-state branch.
            RecordSet = Nothing
        End Try

    End Function

End Module
