' Loads the current user's dashboard display settings from the cnf_user_dsh table into the shared
' User_Table fields. The settings fall into groups by column prefix: vd, na and sc. A matching row
' fills every field it holds, with NULL columns read as an empty string for text and colour values
' and as 0 for numbers and flags. When the query succeeds but finds no row, Default_Cnf_User_Dsh
' supplies the values instead. Text comparisons in this module are case-insensitive.
Option Compare Text

Imports ADODB
Imports Falcon_Dic.Clas_Objetos
Imports Falcon_Sup.Clas_Main

Partial Public Module Mod_Query

    ''' <summary>
    ''' Reads the settings row for Usuario.Id into User_Table, or falls back to Default_Cnf_User_Dsh
    ''' when no row is found.
    ''' </summary>
    Public Sub Load_Cnf_User_Dsh()
        Dim Ssql As String = String.Empty
        Dim rs As Recordset

        rs = New Recordset

        Try
            ' Backticks are removed from the database name so it cannot end the quoted identifier
            ' early. LIMIT 0, 1 returns at most the first matching row.
            Ssql = "SELECT * FROM `" & Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_user_dsh` " & _
                   "WHERE `id_user` = " & Usuario.Id & _
                   " LIMIT 0, 1"

            ' If the query reports failure, the method leaves User_Table as it is and does not
            ' apply the defaults either.
            If Not Falcon_Sup.Clas_MySQL.Query_Consult(Ssql, rs, True, True) Then
                Exit Sub
            End If

            With rs
                ' If the recordset is not open, nothing is loaded or defaulted, and Close is
                ' skipped.
                If .State = ObjectStateEnum.adStateOpen Then
                    If .RecordCount > 0 Then
                        ' IIf evaluates both branches, which is harmless here because reading a
                        ' NULL Value does not throw. A NULL id gives 0, and a NULL text column
                        ' such as vd_backcolor gives "".
                        User_Table.Id = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                        User_Table.Vd_backcolor = IIf(IsDBNull(.Fields("vd_backcolor").Value), "", .Fields("vd_backcolor").Value)
                        User_Table.Vd_font_name = IIf(IsDBNull(.Fields("vd_font_name").Value), "", .Fields("vd_font_name").Value)
                        User_Table.Vd_selectioncolor = IIf(IsDBNull(.Fields("vd_selectioncolor").Value), "", .Fields("vd_selectioncolor").Value)
                        User_Table.Vd_selectionoutlineonly = IIf(IsDBNull(.Fields("vd_selectionoutlineonly").Value), 0, .Fields("vd_selectionoutlineonly").Value)
                        User_Table.Vd_seleciontransparency = IIf(IsDBNull(.Fields("vd_seleciontransparency").Value), 0, .Fields("vd_seleciontransparency").Value)
                        User_Table.Vd_selectionwidth = IIf(IsDBNull(.Fields("vd_selectionwidth").Value), 0, .Fields("vd_selectionwidth").Value)

                        ' The na settings cover background and rose colours, font attributes,
                        ' forecolor, style and transparency.
                        User_Table.Na_backcolor = IIf(IsDBNull(.Fields("na_backcolor").Value), "", .Fields("na_backcolor").Value)
                        User_Table.Na_rose_backcolor = IIf(IsDBNull(.Fields("na_rose_backcolor").Value), "", .Fields("na_rose_backcolor").Value)
                        User_Table.Na_rose_bordercolor = IIf(IsDBNull(.Fields("na_rose_bordercolor").Value), "", .Fields("na_rose_bordercolor").Value)

                        User_Table.Na_font_name = IIf(IsDBNull(.Fields("na_font_name").Value), "", .Fields("na_font_name").Value)
                        User_Table.Na_font_size = IIf(IsDBNull(.Fields("na_font_size").Value), 0, .Fields("na_font_size").Value)
                        User_Table.Na_font_bold = IIf(IsDBNull(.Fields("na_font_bold").Value), 0, .Fields("na_font_bold").Value)
                        User_Table.Na_font_italic = IIf(IsDBNull(.Fields("na_font_italic").Value), 0, .Fields("na_font_italic").Value)
                        User_Table.Na_font_strikeout = IIf(IsDBNull(.Fields("na_font_strikeout").Value), 0, .Fields("na_font_strikeout").Value)
                        User_Table.Vd_selectioncolor = IIf(IsDBNull(.Fields("vd_selectioncolor").Value), "", .Fields("vd_selectioncolor").Value)
                        User_Table.Na_font_underline = IIf(IsDBNull(.Fields("na_font_underline").Value), 0, .Fields("na_font_underline").Value)
                        User_Table.Na_forecolor = IIf(IsDBNull(.Fields("na_forecolor").Value), "", .Fields("na_forecolor").Value)
                        User_Table.Na_style = IIf(IsDBNull(.Fields("na_style").Value), 0, .Fields("na_style").Value)
                        User_Table.Na_transparent = IIf(IsDBNull(.Fields("na_transparent").Value), 0, .Fields("na_transparent").Value)

                        ' The sc settings cover background and divider colours, font attributes,
                        ' forecolor and transparency.
                        User_Table.Sc_backcolor = IIf(IsDBNull(.Fields("sc_backcolor").Value), "", .Fields("sc_backcolor").Value)
                        User_Table.Sc_dividercolor1 = IIf(IsDBNull(.Fields("sc_dividercolor1").Value), "", .Fields("sc_dividercolor1").Value)
                        User_Table.Sc_dividercolor2 = IIf(IsDBNull(.Fields("sc_dividercolor2").Value), "", .Fields("sc_dividercolor2").Value)

                        User_Table.Sc_font_name = IIf(IsDBNull(.Fields("sc_font_name").Value), "", .Fields("sc_font_name").Value)
                        User_Table.Sc_font_size = IIf(IsDBNull(.Fields("sc_font_size").Value), 0, .Fields("sc_font_size").Value)
                        User_Table.Sc_font_bold = IIf(IsDBNull(.Fields("sc_font_bold").Value), 0, .Fields("sc_font_bold").Value)
                        User_Table.Sc_font_italic = IIf(IsDBNull(.Fields("sc_font_italic").Value), 0, .Fields("sc_font_italic").Value)
                        User_Table.Sc_font_strikeout = IIf(IsDBNull(.Fields("sc_font_strikeout").Value), 0, .Fields("sc_font_strikeout").Value)
                        User_Table.Sc_font_underline = IIf(IsDBNull(.Fields("sc_font_underline").Value), 0, .Fields("sc_font_underline").Value)
                        User_Table.Sc_forecolor = IIf(IsDBNull(.Fields("sc_forecolor").Value), "", .Fields("sc_forecolor").Value)
                        User_Table.Sc_transparent = IIf(IsDBNull(.Fields("sc_transparent").Value), 0, .Fields("sc_transparent").Value)
                    Else
                        ' Defaults are used only when the query succeeded and returned no row for
                        ' this user.
                        Default_Cnf_User_Dsh()
                    End If
                    ' Close runs for both the loaded case and the default case, because both stay
                    ' inside the open-state check.
                    .Close()
                End If
            End With

        Finally
            ' The Finally block drops the reference whether or not an exception occurred.
            rs = Nothing
        End Try
    End Sub

End Module
