' Keeps per-user form sizes in the cnf_user_frm table, with an in-memory copy for lookups.
' Init_Cnf_User_Frm fills Table_Cnf_User_Frm from the current user's rows. The Get functions then
' search that list by form name. Record_Position writes a form's current height and width back
' with an insert or an update. Record_Position does not touch the cached list, so new sizes only
' show up after Init_Cnf_User_Frm runs again.
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports ADODB
Imports System.Windows.Forms

Imports Falcon_Sup.Mod_Usr_Msg
Imports Falcon_Sup.Mod_Hand
Imports Falcon_Sup.Mod_Head
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL
Public Module Mod_Cnf_User_Frm


  ''' <summary>
  ''' Shared cache read by the Get functions; loading can leave it Nothing, which each getter checks
  ''' before searching.
  ''' </summary>
  Public Table_Cnf_User_Frm As New List(Of Clas_Cnf_User_Frm)

  Public Sub Init_Cnf_User_Frm()
    Table_Cnf_User_Frm = Load_Cnf_User_Frm()
  End Sub

  ''' <summary>
  ''' Returns an empty list when the query fails or the recordset is not open. Returns Nothing when
  ''' the user has no rows or an exception is raised. Otherwise it returns one entry per row, in
  ''' recordset order.
  ''' </summary>
  Public Function Load_Cnf_User_Frm() As IEnumerable(Of Clas_Cnf_User_Frm)
    Dim Id As Double = 0
    Dim Id_User As Double = 0
    Dim DS_User As String = String.Empty
    Dim Fr_Name As String = String.Empty
    Dim Fr_Height As Integer = 600
    Dim Fr_Width As Integer = 800

    Dim SQL As String = "SELECT * FROM " & MySql_Schema_Name & ".`cnf_user_frm`" &
                        " WHERE `id_user` = " & CStr(Usuario.Id)
    Dim RS As New ADODB.Recordset
    Dim ListCnf_User_Frm As New List(Of Clas_Cnf_User_Frm)
    Try
      If Query_Consult(SQL, RS, True, True) Then
        With RS
          If .State = ADODB.ObjectStateEnum.adStateOpen Then
            If .RecordCount > 0 Then
              Do While Not .EOF
                Id = IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value)
                Id_User = IIf(IsDBNull(.Fields("id_user").Value), 0, .Fields("id_user").Value)
                DS_User = IIf(IsDBNull(.Fields("ds_user").Value), "", .Fields("ds_user").Value)
                Fr_Name = IIf(IsDBNull(.Fields("fr_name").Value), "", .Fields("fr_name").Value)
                ' A null height or width becomes 0 here, not the 600 and 800 the variables start
                ' with.
                Fr_Height = IIf(IsDBNull(.Fields("fr_height").Value), 0, .Fields("fr_height").Value)
                Fr_Width = IIf(IsDBNull(.Fields("fr_width").Value), 0, .Fields("fr_width").Value)

                ' The name read from the table goes through Crypt before it is cached, and
                ' Record_Position applies Crypt to Form.Name before writing it.
                Fr_Name = Crypt(Fr_Name)

                ListCnf_User_Frm.Add(New Clas_Cnf_User_Frm(Id,
                                                       Id_User,
                                                       DS_User,
                                                       Fr_Name,
                                                       Fr_Height,
                                                       Fr_Width))

                .MoveNext()
              Loop
            Else
              ListCnf_User_Frm = Nothing
            End If
            .Close()
          End If
        End With
      End If


      Return ListCnf_User_Frm

    Catch ex As Exception
      Return Nothing
    Finally
      RS = Nothing
    End Try

  End Function


  ''' <summary>
  ''' Returns 0 when no cached row has this name; with duplicate names every match overwrites Res,
  ''' so the last one in the list wins.
  ''' </summary>
  Public Function Get_Cnf_User_Frm_Id(ByVal Fr_Name As String) As Double
    Dim Res As Double = 0
    If Table_Cnf_User_Frm IsNot Nothing Then
      Dim Lista As List(Of Clas_Cnf_User_Frm) = Table_Cnf_User_Frm.FindAll(Function(p) p.Fr_Name = Fr_Name)
      For Each Row As Clas_Cnf_User_Frm In Lista
        Res = Row.Id
      Next
    End If
    Return Res
  End Function


  ''' <summary>
  ''' Returns 600 when the cache is Nothing or nothing matches, e.g. an unknown form name yields
  ''' height 600; with duplicates the last match wins.
  ''' </summary>
  Public Function Get_Cnf_User_Frm_Height(ByVal Fr_Name As String) As Integer
    Dim Res As Integer = 600
    If Table_Cnf_User_Frm IsNot Nothing Then
      Dim Lista As List(Of Clas_Cnf_User_Frm) = Table_Cnf_User_Frm.FindAll(Function(p) p.Fr_Name = Fr_Name)
      For Each Row As Clas_Cnf_User_Frm In Lista
        Res = Row.Fr_Height
      Next
    End If
    Return Res
  End Function


  ''' <summary>
  ''' Falls back to 600 like the height getter, not to the 800 that Load_Cnf_User_Frm starts its
  ''' width variable with.
  ''' </summary>
  Public Function Get_Cnf_User_Frm_Width(ByVal Fr_Name As String) As Integer
    Dim Res As Integer = 600
    If Table_Cnf_User_Frm IsNot Nothing Then
      Dim Lista As List(Of Clas_Cnf_User_Frm) = Table_Cnf_User_Frm.FindAll(Function(p) p.Fr_Name = Fr_Name)
      For Each Row As Clas_Cnf_User_Frm In Lista
        Res = Row.Fr_Width
      Next
    End If
    Return Res
  End Function


  Public Sub Record_Position(ByVal Fr_Name As [Form])
    Dim SQL As String = String.Empty
    Dim Id As Double = 0
    Try

      ' Looks for an existing row for this user and form name; an id above 0 selects the update
      ' path below.
      Id = Get_Value_Field_Table("`id`", "`cnf_user_frm`",
                                 "`id_user` = " & CStr(Usuario.Id) & " AND `fr_name` = '" & Set_String_MySql(Crypt(Fr_Name.Name), False) & "'",
                                 0,
                                 Integracao.BD_Falcon,
                                 False,
                                 False)


      ' Both statements use MySQL's SET form, so one column list serves INSERT and UPDATE.
      SQL = IIf(Id > 0, "UPDATE ", "INSERT INTO ") & MySql_Schema_Name & ".`cnf_user_frm` SET " &
                           "  `id_user` = " & Usuario.Id &
                           ", `ds_user` = '" & Set_String_MySql(Usuario.Name, False) & "'" &
                           ", `fr_name` = '" & Set_String_MySql(Crypt(Fr_Name.Name), False) & "'" &
                           ", `fr_height` = " & Fr_Name.Height &
                           ", `fr_width` = " & Fr_Name.Width &
                           ", `ativo` = 1" & Set_User_Table_Name(User_Table_Update, "")

      ' Only the update gets a WHERE clause, matching on id, user and form name together.
      If Id > 0 Then
        SQL = SQL & " WHERE `id` = " & CStr(Id) &
                    " AND `id_user` = " & CStr(Usuario.Id) & "  " &
                    " AND `fr_name` = '" & Set_String_MySql(Crypt(Fr_Name.Name), False) & "'"
      End If

      ' Any error in lookup or execution is swallowed, so a failed save leaves the size unrecorded
      ' without notice.
      Adodb_Connection.Execute(SQL)
    Catch ex As Exception

    End Try
  End Sub

End Module
