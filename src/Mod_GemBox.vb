' Loads spreadsheets through GemBox.Spreadsheet, picking the loader from the filter chosen in an
' OpenFileDialog: index 1 for XLS, 2 for XLSX and 3 for ODS. Open_Xls and Close_Xls work on a
' caller-owned workbook and dialog and must be given the same dialog, because closing depends on
' its FilterIndex. Charge_Xls_WorkSheets lists the loaded sheets in a ComboBox. Importa_Xls does
' the same open step on module-level objects and writes sheet names and cell values to the debug
' output.
Imports GemBox.Spreadsheet

Public Module Mod_GemBox

    Private Gbssxls_File As New GemBox.Spreadsheet.ExcelFile
    Private lsfd_File As New OpenFileDialog With {.Filter = "XLS (*.xls)|*.xls|XLSX (*.xlsx)|*.xlsx|ODS (*.ods)|*.ods", .FilterIndex = 2}

    '/// Estudos
    Public Sub Importa_Xls()

        ' After OK, FilterIndex reflects the filter the user selected, not the extension of the
        ' chosen file.
        If (lsfd_File.ShowDialog() = DialogResult.OK) Then

            With Gbssxls_File
                If lsfd_File.FilterIndex = 1 Then
                    .LoadXls(lsfd_File.FileName, XlsOptions.None)
                ElseIf lsfd_File.FilterIndex = 2 Then
                    .LoadXlsx(lsfd_File.FileName, XlsxOptions.None)
                ElseIf lsfd_File.FilterIndex = 3 Then
                    .LoadOds(lsfd_File.FileName, OdsOptions.None)
                End If
            End With

        End If

        ' The field is created with New and never cleared, so this check passes even after a
        ' cancelled dialog, and whatever the workbook already holds is walked.
        If (Gbssxls_File IsNot Nothing) Then

            ' Access worksheets using the ExcelFile.Worksheets collection, by name or index.
            For Each ws As ExcelWorksheet In Gbssxls_File.Worksheets

                ' Print all worksheet names.
                Debug.WriteLine(ws.Name)

                For Each row As ExcelRow In ws.Rows

                    If row.Index = 2 Then

                    End If
                    ' AllocatedCells visits only cells the loader created, so blank stretches of a
                    ' row are not printed.
                    For Each cell As ExcelCell In row.AllocatedCells

                        Debug.WriteLine(cell.Value)

                    Next

                Next

            Next

        End If

        ' The preserved-XLSX close is called only when the XLSX filter was in effect.
        If (lsfd_File.FilterIndex = 2) Then Gbssxls_File.ClosePreservedXlsx()

    End Sub

    Public Sub Open_Xls(ByRef Gbssxls_File_Owner As GemBox.Spreadsheet.ExcelFile, ByRef Ofd_File_Owner As OpenFileDialog)

        With Ofd_File_Owner
            ' The filter and default index are reset on every call, so the dialog always opens on
            ' XLSX regardless of earlier use.
            .Filter = "XLS (*.xls)|*.xls|XLSX (*.xlsx)|*.xlsx|ODS (*.ods)|*.ods"
            .FilterIndex = 2 'XLSX
        End With

        If (Ofd_File_Owner.ShowDialog() = DialogResult.OK) Then

            With Gbssxls_File_Owner
                If Ofd_File_Owner.FilterIndex = 1 Then
                    .LoadXls(Ofd_File_Owner.FileName, XlsOptions.None)
                ElseIf Ofd_File_Owner.FilterIndex = 2 Then
                    .LoadXlsx(Ofd_File_Owner.FileName, XlsxOptions.None)
                ElseIf Ofd_File_Owner.FilterIndex = 3 Then
                    .LoadOds(Ofd_File_Owner.FileName, OdsOptions.None)
                End If
            End With

        End If

    End Sub

    Public Sub Close_Xls(ByRef Gbssxls_File_Owner As GemBox.Spreadsheet.ExcelFile, ByRef Ofd_File_Owner As OpenFileDialog)

        If (Ofd_File_Owner.FilterIndex = 2) Then Gbssxls_File_Owner.ClosePreservedXlsx()

    End Sub

    Public Sub Charge_Xls_WorkSheets(ByRef Gbssxls_File_Owner As GemBox.Spreadsheet.ExcelFile, ByRef ComboBox_Owner As ComboBox)

        With ComboBox_Owner

            ' The list is cleared first, so repeated calls show only the current workbook's
            ' sheets, in workbook order.
            .Items.Clear()

            For Each WS As ExcelWorksheet In Gbssxls_File_Owner.Worksheets

                .Items.Add(WS.Name)

            Next

        End With

    End Sub

End Module
