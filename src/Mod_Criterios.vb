' Builds a SQL filter that ties rows of a dependent table to the record currently shown in an
' owner control. The owner's id comes from a Txt_Id text box inside the control. The filter
' compares that id with each id_ column that Get_Columns_Dependency reports for the dependent
' table or its vw_ view.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Windows.Forms

Imports Falcon_Sup.Mod_Usr_Msg
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_Head

Public Module Mod_Criterios


  Public Function Get_Criterion_Sub_Table_Dependecy(ByRef Control_Owner As System.Windows.Forms.Control,
                                                    Optional ByVal Table_Name_Dependency As String = "",
                                                    Optional Restrict_Field As Boolean = False,
                                                    Optional Using_View As Boolean = True) As String
    Dim Res As String = String.Empty
    Dim Id_Owner As Double = 0
    Dim Table_Name_Owner As String = Normalize_Table_Name(Control_Owner.Name)
    Dim Field_Id_Owner As String = "`" & "id_" & Table_Name_Owner.Replace("`", "") & "`"
    Dim Controles As System.Windows.Forms.Control.ControlCollection
    Dim ListControls() As Control = Nothing
    Controles = Control_Owner.Controls

    ' The view is used only if Using_View is True and Valid_Table_Exists finds it; Or does not
    ' short-circuit, so the existence check runs either way.
    Dim Table_View As String = "`" & "vw_" & Table_Name_Dependency.Replace("`", "") & "`"
    If Not Valid_Table_Exists(Table_View, "") Or Not Using_View Then
      Table_View = String.Empty
    End If

    Dim List_Fields() As String = Split(Get_Columns_Dependency(If(Table_View.Trim.Length > 0, Table_View, Table_Name_Dependency), Table_Name_Owner, "", False, False, Restrict_Field, Field_Id_Owner), ",")

    ' The search is recursive; with several Txt_Id text boxes the last one wins, and non-numeric
    ' text gives id 0.
    ListControls = Controles.Find("Txt_Id", True)
    For Each Control As Control In ListControls
      If TypeOf Control Is System.Windows.Forms.TextBox Then
        With CType(Control, System.Windows.Forms.TextBox)
          Id_Owner = Convert.ToDouble(IIf(IsNumeric(.Text), .Text, 0))
        End With
      End If
    Next


    ' An upper bound above 0 needs at least two entries, so a single column is skipped and the
    ' fallback below applies. Example: fields id_a,id_b with id 5 give (`id_a` = 5 OR `id_b` = 5).
    If List_Fields.GetUpperBound(0) > 0 Then
      For Count = List_Fields.GetLowerBound(0) To List_Fields.GetUpperBound(0)
        If List_Fields(Count).Contains("id_") Then
          Res = Res & IIf(Res.Trim.Length > 0, " OR ", "") & "`" & List_Fields(Count) & "` = " & Id_Owner
        End If
      Next
    End If

    If Res.Trim.Length > 0 Then
      Res = "(" & Res & ")"
    Else
      ' The fallback compares the owner's own id column, e.g. `id_cliente` = 5 for an owner table
      ' named cliente.
      Res = Field_Id_Owner & " = " & CStr(Id_Owner)
    End If

    Return Res
  End Function


End Module
