' Fills Windows Forms ListViews with sectors, collaborators or team members, and fills an
' ImageList with collaborator pictures, all through the shared helpers Load_ListView_Single and
' Load_Imagem_List_From_Table. The collaborator and team loaders choose their columns by the
' list's current view. Two criterion functions build SQL filter text: one from the checked or
' selected sector items, and one for a team id. Their output has the same string form as the
' Criterion_Owner parameter that the loaders accept.
Imports System.Windows.Forms
Public Module Mod_Services_Order

    '----------------------------------------------------------------------------------------------------------
    '--------------------------       Rotina especifica do modulo            ----------------------------------
    '----------------------------------------------------------------------------------------------------------

    'Carrega os setores disponiveis
    Public Sub Load_ListView_Sectors(ByRef ListView_Owner As ListView)

        ' Unlike the collaborator loaders, this call passes no key column, no filter criterion and
        ' no extra column list, and it always uses the fixed width 500.
        Call Load_ListView_Single(ListView_Owner,
                                  "",
                                  "descricao",
                                  "equipe",
                                  Nothing,
                                  {"descricao"},
                                  False,
                                  False,
                                  "",
                                  500, "")

    End Sub
    'Carrega os colaboradores pertencentes ao setor selecionado
    Public Sub Load_ListView_Collaborator(ByRef ListView_Owner As ListView, Width_Col As Integer, Criterion_Owner As String)

        ' Only LargeIcon and Details views are handled, so a list in List, SmallIcon or Tile view
        ' is left unchanged.
        If ListView_Owner.View = View.LargeIcon Then

            ' Icon view passes short code columns with a fixed width of 500 and ignores Width_Col.
            ' It also passes True for the eighth argument, where the Details branch passes False.
            Call Load_ListView_Single(ListView_Owner,
                                      "`id`",
                                      "`descricao`",
                                      "",
                                      {"`sigla`", "`sg_setor`", "`sg_profissao`"},
                                      {"`descricao`"},
                                      True,
                                      True,
                                      Criterion_Owner,
                                      500, "")


        ElseIf ListView_Owner.View = View.Details Then

            ' Details view passes the full description columns and uses the caller's Width_Col.
            Call Load_ListView_Single(ListView_Owner,
                                      "`id`",
                                      "`descricao`",
                                      "",
                                      {"`sigla`", "`descricao`", "`ds_setor`", "ds_profissao"},
                                       {"`descricao`"},
                                       True,
                                       False,
                                       Criterion_Owner,
                                       Width_Col, "")

        End If

    End Sub
    'Carrega a Equipe vinculada ao contrato
    Public Sub Load_LisView_Team_Collaborator(ByRef ListView_Owner As ListView, Width_Col As Integer, Criterion_Owner As String)
        ' Follows the same view split as Load_ListView_Collaborator, but keys items on
        ' `id_colaborador` and takes its columns from the team-member fields.
        If ListView_Owner.View = View.LargeIcon Then
            Call Load_ListView_Single(ListView_Owner,
                                      "`id_colaborador`",
                                      "`ds_colaborador`",
                                      "",
                                      {"`sg_colaborador`", "`sg_setor`", "`sg_profissao`"},
                                      {"`sg_colaborador`"},
                                      True,
                                      True,
                                      Criterion_Owner,
                                      500, "")
        ElseIf ListView_Owner.View = View.Details Then
            Call Load_ListView_Single(ListView_Owner,
                                      "`id_colaborador`",
                                      "`ds_colaborador`",
                                      "",
                                      {"`sg_colaborador`", "`ds_colaborador`", "`ds_setor`", "`ds_profissao`"},
                                       {"`ds_colaborador`"},
                                       True,
                                       False,
                                       Criterion_Owner,
                                       Width_Col, "")
        End If
    End Sub
    'Prepara o criterio instrução SQL que determina os setores selecionados
    Public Function Get_Criterion_ListView_Sector_Collaborator(ByRef ListView_Sector As ListView) As String
        ' Ids are read from each item's Name and held as Double, so a whole number such as 3 is
        ' appended as "3".
        Dim wID_Owner As Double = 0.0
        Dim wCriterio As String = ""
        'Setores selecionados
        With ListView_Sector
            ' Checked items take priority, and selected items are used only when nothing is
            ' checked.
            If .CheckedItems.Count > 0 Then
                For I As Integer = 0 To .CheckedItems.Count - 1
                    ' A non-numeric Name becomes 0 and is then dropped by the test below. For
                    ' example, checked names "3", "x" and "7" give "3,7" and then "`id_setor`
                    ' IN(3,7)".
                    wID_Owner = CDbl(IIf(IsNumeric(.CheckedItems(I).Name.ToString()), .CheckedItems(I).Name.ToString(), 0))
                    If wID_Owner > 0 Then
                        wCriterio = wCriterio & IIf(wCriterio.Trim.Length > 0, ",", "") & wID_Owner
                    End If
                Next
            ElseIf .SelectedItems.Count > 0 Then

                For I As Integer = 0 To .SelectedItems.Count - 1
                    wID_Owner = CDbl(IIf(IsNumeric(.SelectedItems(I).Name.ToString()), .SelectedItems(I).Name.ToString(), 0))
                    If wID_Owner > 0 Then
                        wCriterio = wCriterio & IIf(wCriterio.Trim.Length > 0, ",", "") & wID_Owner
                    End If
                Next

            End If
            ' When no item has a positive numeric id, the empty string is returned, which gives no
            ' sector filter.
            If wCriterio.Trim <> "" Then
                wCriterio = IIf(wCriterio.Trim.Length > 0, "`id_setor` IN(" & wCriterio & ")", "")
            End If
        End With
        Return wCriterio
    End Function
    'Identifica os membros da equipe
    Public Function Get_Criterion_Id_Team(Id_Team As Double) As String

        ' The id is concatenated directly, so Id_Team 12 gives "`id_equipe` = 12".
        Return "`id_equipe` = " & Id_Team

    End Function
    'Carrega as imagens dos colaboradores
    Public Sub Load_ImageList_Collaborator(ByRef ImageList_Owner As ImageList)

        ' Reads pictures from the "igl_colaborador" table into the given ImageList, with
        ' Clas_Objetos.CO_PictureBox_Image_Collaborator as the third argument and empty strings
        ' for the last two arguments.
        Call Load_Imagem_List_From_Table(ImageList_Owner, "igl_colaborador", Clas_Objetos.CO_PictureBox_Image_Collaborator, "", "")

    End Sub

End Module
