' Stand-in replacing the commercial GemBox.Spreadsheet component for this build.
' A1-style cell names and sheet limits.

Imports System.Globalization

Namespace GemBox.Spreadsheet

    Friend Module CellNames

        ''' <summary>Rows and columns a sheet can hold (the xlsx limits).</summary>
        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxColumns As Integer = 16384

        ''' <summary>0 -> "A", 25 -> "Z", 26 -> "AA".</summary>
        Friend Function ColumnName(columnIndex As Integer) As String
            If columnIndex < 0 OrElse columnIndex >= MaxColumns Then Throw New ArgumentOutOfRangeException(NameOf(columnIndex))
            Dim name As String = ""
            Dim n As Integer = columnIndex + 1
            Do While n > 0
                Dim m As Integer = (n - 1) Mod 26
                name = ChrW(AscW("A"c) + m) & name
                n = (n - 1) \ 26
            Loop
            Return name
        End Function

        ''' <summary>(0, 0) -> "A1".</summary>
        Friend Function CellName(rowIndex As Integer, columnIndex As Integer) As String
            Return ColumnName(columnIndex) & (rowIndex + 1).ToString(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>"B3" -> row 2, column 1. Letters are case-insensitive; "$" marks are allowed.</summary>
        Friend Sub ParseCellName(name As String, ByRef rowIndex As Integer, ByRef columnIndex As Integer)
            If name Is Nothing Then Throw New ArgumentNullException(NameOf(name))
            Dim text As String = name.Replace("$", "").Trim().ToUpperInvariant()
            Dim i As Integer = 0
            Dim column As Integer = 0
            Do While i < text.Length AndAlso text(i) >= "A"c AndAlso text(i) <= "Z"c
                column = column * 26 + (AscW(text(i)) - AscW("A"c) + 1)
                If column > MaxColumns Then Exit Do
                i += 1
            Loop
            Dim row As Integer
            If i = 0 OrElse i = text.Length OrElse column > MaxColumns _
               OrElse Not Integer.TryParse(text.Substring(i), NumberStyles.None, CultureInfo.InvariantCulture, row) _
               OrElse row < 1 OrElse row > MaxRows Then
                Throw New ArgumentException("'" & name & "' is not a cell name such as A1.", NameOf(name))
            End If
            rowIndex = row - 1
            columnIndex = column - 1
        End Sub

        ''' <summary>The xls and xlsx rule for sheet names: 1 to 31 characters, none of : \ / ? * [ ], no apostrophe at either end.</summary>
        Friend Sub CheckSheetName(name As String)
            If String.IsNullOrEmpty(name) Then Throw New ArgumentException("A worksheet name cannot be empty.", NameOf(name))
            If name.Length > 31 Then Throw New ArgumentException("The worksheet name '" & name & "' is longer than 31 characters.", NameOf(name))
            If name.IndexOfAny(":\/?*[]".ToCharArray()) >= 0 OrElse name.StartsWith("'") OrElse name.EndsWith("'") Then
                Throw New ArgumentException("The worksheet name '" & name & "' holds a character a sheet name cannot have.", NameOf(name))
            End If
        End Sub

        ''' <summary>The item stored under the key, made and stored first when there is none.</summary>
        Friend Function Get_Or_Add(Of T)(store As IDictionary(Of Integer, T), key As Integer, limit As Integer, make As Func(Of T)) As T
            If key < 0 OrElse key >= limit Then Throw New ArgumentOutOfRangeException(NameOf(key))
            Dim item As T = Nothing
            If Not store.TryGetValue(key, item) Then
                item = make()
                store.Add(key, item)
            End If
            Return item
        End Function

    End Module

End Namespace
