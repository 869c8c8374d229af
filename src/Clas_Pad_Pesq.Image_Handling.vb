' Fills an ImageList from image columns of a MySQL table and writes single images back to a row,
' using ADODB recordsets opened through Clas_MySQL.Query_Consult. Load_ImagemList walks the active
' rows and calls Get_Image_ImageList on each current row, so the helper must be given a recordset
' already positioned on a record. Every loaded image is rebuilt as a 600x202 thumbnail, and its
' key is the row id as text. Both save methods look up one row by id and assign the encoded bytes
' to the image field before Update. The ImageList save encodes as PNG, while the PictureBox save
' keeps the image's own format.
Imports ADODB
Imports System.Runtime.InteropServices
Imports System.IO
Imports Falcon_Sup

Partial Public Class Clas_Pad_Pesq

#Region "Manipulacao de Imagens"
    '*******************************************************************
    '   Metodo para carregar imagens em um ImageList
    '*******************************************************************
    Public Shared Sub Load_ImagemList(ByRef pImageList As ImageList, _
                                      ByVal pName As String, _
                                      ByVal pCampo_Imagem As String, _
                                      Optional ByVal pDataBase As String = "", _
                                      Optional pCriterio As String = "")

        ' Holds the row id that becomes the image key; for example, id 42 is converted to 42.0 and
        ' then to the key "42".
        Dim w_i_Count_Images As Double = 0
        Dim w_s_Table_Schema As String = ""
        ' Stays False when pCampo_Imagem is blank, so no query runs and the list is left cleared
        ' and empty.
        Dim w_b_Exist_Column As Boolean = False
        Dim w_sr_SQL As String = ""
        Dim w_Rst_Aux As New ADODB.Recordset
        Dim w_s_Table_Name As String = ""
        Try
            '-- limpa valores existentes no imagelist
            pImageList.Images.Clear()

            '-- Define o nome do database
            If pDataBase.Trim = "" Then
                ' pDataBase is passed ByVal, so this default schema applies only inside this call.
                pDataBase = Clas_MySQL.MySql_Schema_Name
            End If

            '-- Atribui nome da tabela para a variável.
            w_s_Table_Name = Get_Table_Name(pName)

            '-- valida nome da coluna da imagem
            If Not pCampo_Imagem.Trim = "" Then
                ' Checks the column before it goes into the query, so a wrong name skips the load
                ' instead of reaching the database.
                w_b_Exist_Column = Mod_Hand.Valid_Exist_Column_Name(pDataBase, w_s_Table_Name, pCampo_Imagem)
            End If

            '-- Cria a SQL
            If w_b_Exist_Column Then
                ' pCriterio is appended directly after the active filter, so it must begin with
                ' its own connector; for example, "AND tipo = 2" yields "WHERE `ativo` = 1 AND
                ' tipo = 2".
                w_sr_SQL = "SELECT * FROM " & pDataBase & "." & w_s_Table_Name & " WHERE `ativo` = 1 " & pCriterio

                If Clas_MySQL.Query_Consult(w_sr_SQL, w_Rst_Aux, True, True) Then
                    With w_Rst_Aux
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            If .RecordCount > 0 Then
                                Do Until .EOF
                                    ' A NULL id becomes 0, so every such row gets the key "0" in
                                    ' the list.
                                    w_i_Count_Images = Convert.ToDouble(IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value))

                                    '--cria a imagem no imagelist
                                    pImageList.Images.Add(w_i_Count_Images.ToString, _
                                                          If(Get_Image_ImageList(w_Rst_Aux, pCampo_Imagem), New Bitmap(16, 16)))
                                    ' Moves to the next record before the next loop pass;
                                    ' Get_Image_ImageList always reads whichever row is current.
                                    .MoveNext()
                                Loop
                            End If

                            ' Closed only when it was opened; any exception goes to the empty
                            ' Catch, keeping the images already added.
                            .Close()

                        End If
                    End With
                End If
            End If
        Catch ex As Exception
        Finally
            w_Rst_Aux = Nothing
        End Try
    End Sub


    '*******************************************************************
    '   Method to save New/Changed Image to Databank.
    '*******************************************************************

    Public Shared Sub Salva_Imagem_ImageList(ByVal pId As Double,
                                             ByRef pImageList As ImageList,
                                             ByVal pTable_Schema As String,
                                             ByVal pTable_Name As String,
                                             ByVal pKey As String,
                                             ByVal pCampo_Imagem As String)

        Dim w_ms_Imagem As New MemoryStream
        Dim w_b_Imagem_Array() As Byte = Nothing
        Dim w_Rst_Img As ADODB.Recordset = New ADODB.Recordset
        Try
            ' An id of zero or less skips the save entirely, with no message.
            If pId > 0 Then
                ' ImageList returns Nothing for a key it does not hold, so a missing key also
                ' skips the save.
                If Not IsNothing(pImageList.Images.Item(pKey)) Then
                    '-- Salva Imagem no Mermory Stream
                    pImageList.Images.Item(pKey).Save(w_ms_Imagem, System.Drawing.Imaging.ImageFormat.Png)

                    '-- carrega o Memostream para o Byte
                    w_b_Imagem_Array = w_ms_Imagem.ToArray()

                    '-- Fecha o Memory Stream
                    w_ms_Imagem.Close()

                    ' Selects the target row by its numeric id; the byte array is already complete
                    ' at this point because the stream was closed above.
                    If Clas_MySQL.Query_Consult("SELECT * FROM " & pTable_Schema & "." & _
                                                pTable_Name & " WHERE `id` = " & CStr(pId), _
                                                w_Rst_Img, True, True) Then
                        With w_Rst_Img
                            If .State = ADODB.ObjectStateEnum.adStateOpen Then
                                If .RecordCount > 0 Then
                                    ' Only the first row returned is written, and Update then
                                    ' sends the new bytes to the database.
                                    .Fields(pCampo_Imagem).Value = w_b_Imagem_Array
                                    .Update()
                                End If

                                .Close()

                            End If
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user and the method then returns normally, so callers get no
            ' failure signal.
            MessageBox.Show("Erro: " & ex.Message,
                            Clas_Main.Default_MessageBox_System,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        Finally
            w_b_Imagem_Array = Nothing
            w_ms_Imagem.Dispose()
            ' Drops the recordset reference; it has already been closed when the query succeeded.
            w_Rst_Img = Nothing
        End Try
    End Sub

    '*******************************************************************
    '   Get Image from Rst
    '*******************************************************************
    Private Shared Function Get_Image_ImageList(ByVal prst_Aux As ADODB.Recordset,
                                                ByVal pCampo_Imagem As String) As Image
        Dim w_img As Image = Nothing
        Try
            With prst_Aux
                ' Reads the recordset's current row only; the caller must not be at EOF.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    If .RecordCount > 0 Then
                        ' A NULL image field cannot convert to Byte(), so the Catch returns
                        ' Nothing and the caller adds a blank 16x16 bitmap.
                        Dim w_b_Buffer() As Byte = .Fields(pCampo_Imagem).Value
                        Dim w_MemoryStream As New System.IO.MemoryStream(w_b_Buffer)
                        '-- Get thumbnailimage para forçar a imagem ser reconstruida toda
                        w_img = Image.FromStream(w_MemoryStream).GetThumbnailImage(600, 202, Nothing, System.IntPtr.Zero)
                        w_b_Buffer = Nothing
                        w_MemoryStream.Dispose()
                    End If
                End If
            End With
            ' Returns Nothing when the recordset is closed or empty, which leads to the same
            ' blank-bitmap fallback.
            Return w_img
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    '*******************************************************************
    '   Method to save New/Changed Image to Databank.
    '*******************************************************************
    Public Shared Sub Salva_Imagem_PictureBox(ByVal pId As Double,
                                               ByRef pPictureBox As PictureBox,
                                               ByVal pTable_Schema As String,
                                               ByVal pTable_Name As String,
                                               ByVal pCampo_Imagem As String)

        Dim w_ms_Imagem As New MemoryStream
        Dim w_b_Imagem_Array() As Byte = Nothing
        Dim w_Rst_Img As ADODB.Recordset = New ADODB.Recordset
        Try
            ' Same guard as the ImageList save: ids of zero or less write nothing.
            If pId > 0 Then
                If Not IsNothing(pPictureBox.Image) Then
                    '-- Salva Imagem no Mermory Stream
                    pPictureBox.Image.Save(w_ms_Imagem, pPictureBox.Image.RawFormat)

                    '-- carrega o Memostream para o Byte
                    w_b_Imagem_Array = w_ms_Imagem.ToArray()

                    '-- Fecha o Memory Stream
                    w_ms_Imagem.Close()

                    If Clas_MySQL.Query_Consult("SELECT * FROM " & pTable_Schema & "." & _
                                                pTable_Name & " WHERE `id` = " & CStr(pId), _
                                                w_Rst_Img, True, True) Then
                        With w_Rst_Img
                            If .State = ADODB.ObjectStateEnum.adStateOpen Then
                                If .RecordCount > 0 Then
                                    ' Writes the byte array into the image field of the matched
                                    ' row. Update commits it, and only when the id exists.
                                    .Fields(pCampo_Imagem).Value = w_b_Imagem_Array
                                    .Update()
                                End If

                                .Close()

                            End If
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            ' Reports the error with the system caption from Clas_Main; the Finally block still
            ' releases the stream and recordset.
            MessageBox.Show("Erro: " & ex.Message,
                            Clas_Main.Default_MessageBox_System,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        Finally
            w_b_Imagem_Array = Nothing
            w_ms_Imagem.Dispose()
            w_Rst_Img = Nothing
        End Try
    End Sub
#End Region

End Class
