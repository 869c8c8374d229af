' Copies rows of source tables into the matching "prj_" tables, each copy tagged with a project
' and a movement type. Insert_Prj_Tables_Dwg reads record ids from two grids, and
' Insert_Prj_Tables_Dmv takes them from two parameter objects. Both fill one Prj_Parameters object
' per call and hand it to Insert_Prj_Tables, which builds INSERT ... SELECT statements and runs
' them on Adodb_Connection. The "new" side always gets the form's main movement type. The "old"
' side gets the _X movement type whenever Id_Tipo_Prj_Movto_Item_X is positive. Both wrappers stop
' at the first False from Insert_Prj_Tables.
Imports Falcon_Sup
Imports Falcon_Sup.Clas_Main
Imports Falcon_Sup.Clas_MySQL

Partial Public Module Mod_Query
    Public Sub Insert_Prj_Tables_Dwg(ByRef DataGridView_Owner_New As DataGridView,
                                     ByRef DataGridView_Owner_Old As DataGridView,
                                     Parameters_Forms As Clas_Forms.Call_Forms)
        Dim Str_INSERT As String = String.Empty
        Dim Dbl_Codigo As Double = 0
        ' One object is reused for every row of both grids, and before each call all eight fields
        ' are set again, so no value from an earlier row reaches a later one.
        Dim Objt_PRj_Table_Name As Clas_Prj.Prj_Parameters = New Clas_Prj.Prj_Parameters
        Dim Dgv As DataGridView
        Try
            Dgv = DataGridView_Owner_New
            ' The table name comes from the grid name alone, e.g. "Dwg_Poste_Instalar" becomes
            ' "dwg_poste_instalar", then "dwg_poste", then "poste", and the id column read below
            ' is then "id_poste".
            Str_INSERT = Dgv.Name.ToLower.Replace("_instalar", "").Replace("_new", "").Replace("dwg_", "")
            If Dgv.Rows.Count > 0 Then
                For Each Row As DataGridViewRow In Dgv.Rows
                    ' A cell whose value is not numeric gives 0, so that row is skipped. A grid
                    ' without an "id_<table>" column throws, and the handler below reports it.
                    Dbl_Codigo = IIf(IsNumeric(Row.Cells("id_" + Str_INSERT).Value), Row.Cells("id_" + Str_INSERT).Value, 0)
                    If Dbl_Codigo > 0 Then
                        Objt_PRj_Table_Name.Id_Prj = Parameters_Forms.Id_Project
                        ' Nothing in the form's project or movement text is stored as "", so
                        ' Insert_Prj_Tables always receives strings here.
                        Objt_PRj_Table_Name.Sg_Prj = IIf(IsNothing(Parameters_Forms.Sg_Project), "", Parameters_Forms.Sg_Project)
                        Objt_PRj_Table_Name.Ds_Prj = IIf(IsNothing(Parameters_Forms.Ds_Project), "", Parameters_Forms.Ds_Project)
                        Objt_PRj_Table_Name.Id_Type_Prj_Movto_Iten = Parameters_Forms.Id_Tipo_Prj_Movto_Item
                        Objt_PRj_Table_Name.Sg_Type_Prj_Movto_Iten = IIf(IsNothing(Parameters_Forms.Sg_Tipo_Prj_Movto_Item), "", Parameters_Forms.Sg_Tipo_Prj_Movto_Item)
                        Objt_PRj_Table_Name.Ds_Type_Prj_Movto_Iten = IIf(IsNothing(Parameters_Forms.Ds_Tipo_Prj_Movto_Item), "", Parameters_Forms.Ds_Tipo_Prj_Movto_Item)
                        Objt_PRj_Table_Name.Table_Name = Str_INSERT
                        Objt_PRj_Table_Name.Id_Table = Dbl_Codigo
                        ' Insert_Prj_Tables shows its own database errors and rolls back the
                        ' caller's transaction, so a failed row ends the copy: later rows would
                        ' be stored outside that transaction.
                        If Not Insert_Prj_Tables(Objt_PRj_Table_Name) Then Exit Sub
                    End If
                Next
            End If
            Dgv = Nothing
            Dgv = DataGridView_Owner_Old
            ' The old grid is named with "_retirar" in place of "_instalar", e.g.
            ' "Dwg_Poste_Retirar" also yields "poste".
            Str_INSERT = Dgv.Name.ToLower.Replace("_retirar", "").Replace("_new", "").Replace("dwg_", "")
            If Dgv.Rows.Count > 0 Then
                For Each Row As DataGridViewRow In Dgv.Rows
                    Dbl_Codigo = IIf(IsNumeric(Row.Cells("id_" + Str_INSERT).Value), Row.Cells("id_" + Str_INSERT).Value, 0)
                    If Dbl_Codigo > 0 Then
                        Objt_PRj_Table_Name.Id_Prj = Parameters_Forms.Id_Project
                        Objt_PRj_Table_Name.Sg_Prj = IIf(IsNothing(Parameters_Forms.Sg_Project), "", Parameters_Forms.Sg_Project)
                        Objt_PRj_Table_Name.Ds_Prj = IIf(IsNothing(Parameters_Forms.Ds_Project), "", Parameters_Forms.Ds_Project)
                        ' The old side takes the _X movement type when its id is positive. With
                        ' Id_Tipo_Prj_Movto_Item_X = 0 the main type is used, and with 3 the id is
                        ' 3 and the short and long texts come from the _X fields too.
                        Objt_PRj_Table_Name.Id_Type_Prj_Movto_Iten = IIf(Parameters_Forms.Id_Tipo_Prj_Movto_Item_X > 0, Parameters_Forms.Id_Tipo_Prj_Movto_Item_X, Parameters_Forms.Id_Tipo_Prj_Movto_Item)
                        Objt_PRj_Table_Name.Sg_Type_Prj_Movto_Iten = IIf(Parameters_Forms.Id_Tipo_Prj_Movto_Item_X > 0, IIf(IsNothing(Parameters_Forms.Sg_Tipo_Prj_Movto_Item_X), "", Parameters_Forms.Sg_Tipo_Prj_Movto_Item_X), IIf(IsNothing(Parameters_Forms.Sg_Tipo_Prj_Movto_Item), "", Parameters_Forms.Sg_Tipo_Prj_Movto_Item))
                        Objt_PRj_Table_Name.Ds_Type_Prj_Movto_Iten = IIf(Parameters_Forms.Id_Tipo_Prj_Movto_Item_X > 0, IIf(IsNothing(Parameters_Forms.Ds_Tipo_Prj_Movto_Item_X), "", Parameters_Forms.Ds_Tipo_Prj_Movto_Item_X), IIf(IsNothing(Parameters_Forms.Ds_Tipo_Prj_Movto_Item), "", Parameters_Forms.Ds_Tipo_Prj_Movto_Item))
                        Objt_PRj_Table_Name.Table_Name = Str_INSERT
                        Objt_PRj_Table_Name.Id_Table = Dbl_Codigo
                        ' A failure here also ends the copy of the old grid, so later rows are not
                        ' copied.
                        If Not Insert_Prj_Tables(Objt_PRj_Table_Name) Then Exit Sub
                    End If
                Next
            End If
            Dgv = Nothing
        Catch Ex As Exception
            ' This handler sends no ROLLBACK. Rows copied before the exception stay as they are,
            ' unlike the database failures handled inside Insert_Prj_Tables.
            MessageBox.Show("Erro: " + Ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the new record and then the old one into the same project table, named by
    ''' Parameters_Forms.Table_Name. Either record may be Nothing, and then only the other is
    ''' copied. When the new record's copy fails, the old one is not copied.
    ''' </summary>
    Public Sub Insert_Prj_Tables_Dmv(Parameters_Dmv_New As Clas_Dmv.Dmv_Parameters, Parameters_Dmv_Old As Clas_Dmv.Dmv_Parameters, Parameters_Forms As Clas_Forms.Call_Forms)
        ' The same object serves both records. The second block sets every field again, so nothing
        ' from the new record is carried over.
        Dim Objt_Table As Clas_Prj.Prj_Parameters = New Clas_Prj.Prj_Parameters
        Dim Str_INSERT As String = String.Empty
        If Not IsNothing(Parameters_Dmv_New) Then
            Objt_Table.Id_Prj = Parameters_Forms.Id_Project
            Objt_Table.Sg_Prj = IIf(IsNothing(Parameters_Forms.Sg_Project), "", Parameters_Forms.Sg_Project)
            Objt_Table.Ds_Prj = IIf(IsNothing(Parameters_Forms.Ds_Project), "", Parameters_Forms.Ds_Project)
            Objt_Table.Id_Type_Prj_Movto_Iten = Parameters_Forms.Id_Tipo_Prj_Movto_Item
            Objt_Table.Sg_Type_Prj_Movto_Iten = IIf(IsNothing(Parameters_Forms.Sg_Tipo_Prj_Movto_Item), "", Parameters_Forms.Sg_Tipo_Prj_Movto_Item)
            Objt_Table.Ds_Type_Prj_Movto_Iten = IIf(IsNothing(Parameters_Forms.Ds_Tipo_Prj_Movto_Item), "", Parameters_Forms.Ds_Tipo_Prj_Movto_Item)
            ' When the form has no table name this gives "", and Insert_Prj_Tables then returns
            ' True without copying anything.
            Objt_Table.Table_Name = IIf(IsNothing(Parameters_Forms.Table_Name), "", Parameters_Forms.Table_Name)
            Objt_Table.Id_Table = Parameters_Dmv_New.Id_Table
            ' On False the old record is not copied, because Insert_Prj_Tables has already
            ' reported the error and rolled back.
            If Not Insert_Prj_Tables(Objt_Table) Then Exit Sub
        End If
        If Not IsNothing(Parameters_Dmv_Old) Then
            Objt_Table.Id_Prj = Parameters_Forms.Id_Project
            Objt_Table.Sg_Prj = IIf(IsNothing(Parameters_Forms.Sg_Project), "", Parameters_Forms.Sg_Project)
            Objt_Table.Ds_Prj = IIf(IsNothing(Parameters_Forms.Ds_Project), "", Parameters_Forms.Ds_Project)
            ' This is the same _X rule as for the old grid in Insert_Prj_Tables_Dwg: a positive
            ' Id_Tipo_Prj_Movto_Item_X replaces the id and both texts of the movement type.
            Objt_Table.Id_Type_Prj_Movto_Iten = IIf(Parameters_Forms.Id_Tipo_Prj_Movto_Item_X > 0, Parameters_Forms.Id_Tipo_Prj_Movto_Item_X, Parameters_Forms.Id_Tipo_Prj_Movto_Item)
            Objt_Table.Sg_Type_Prj_Movto_Iten = IIf(Parameters_Forms.Id_Tipo_Prj_Movto_Item_X > 0, IIf(IsNothing(Parameters_Forms.Sg_Tipo_Prj_Movto_Item_X), "", Parameters_Forms.Sg_Tipo_Prj_Movto_Item_X), IIf(IsNothing(Parameters_Forms.Sg_Tipo_Prj_Movto_Item), "", Parameters_Forms.Sg_Tipo_Prj_Movto_Item))
            Objt_Table.Ds_Type_Prj_Movto_Iten = IIf(Parameters_Forms.Id_Tipo_Prj_Movto_Item_X > 0, IIf(IsNothing(Parameters_Forms.Ds_Tipo_Prj_Movto_Item_X), "", Parameters_Forms.Ds_Tipo_Prj_Movto_Item_X), IIf(IsNothing(Parameters_Forms.Ds_Tipo_Prj_Movto_Item), "", Parameters_Forms.Ds_Tipo_Prj_Movto_Item))
            Objt_Table.Table_Name = IIf(IsNothing(Parameters_Forms.Table_Name), "", Parameters_Forms.Table_Name)
            Objt_Table.Id_Table = Parameters_Dmv_Old.Id_Table
            ' The result can be ignored here because nothing follows, and the error has already
            ' been shown by the callee.
            Insert_Prj_Tables(Objt_Table)
        End If
    End Sub
    ''' <summary>
    ''' Copies one source row, then its "_del" and "_dlo" rows, into the matching "prj_" tables.
    ''' Each copy is tagged with the project and the movement type. Returns False when a
    ''' statement fails, and True otherwise, also when there is nothing to copy.
    ''' </summary>
    Public Function Insert_Prj_Tables(Parameters_Prj As Clas_Prj.Prj_Parameters) As Boolean
        Dim Str_INSERT As String = String.Empty
        Dim Str_Columns_Name As String = String.Empty
        Dim Str_Columns_Name_User As String = String.Empty
        Dim Str_User_Insert As String = String.Empty
        Dim Str_Table_Name As String = String.Empty
        Try
            ' The user column name is stripped of backticks and spaces so that it matches the
            ' plain names in the column lists built below.
            Str_User_Insert = Get_User_Column_Name.Replace("`", "").Replace(" ", "")
            If IsNothing(Parameters_Prj) Then
                Return True
            End If
            ' A missing table name or an id of zero or less means there is nothing to copy. That
            ' counts as success, so callers continue with their next row.
            If Not (Not String.IsNullOrEmpty(Parameters_Prj.Table_Name) And Parameters_Prj.Id_Table > 0) Then
                Return True
            End If

            ' For example, "poste_dmv" becomes "poste", so "poste" is copied into "prj_poste".
            Str_Table_Name = Parameters_Prj.Table_Name.Replace("_dmv", "").Replace("`", "")
            ' The target columns come from the prj_ table. The source columns at the next line
            ' have the user column removed, because its value is supplied separately by
            ' Set_User_Table_Name at the end of the SELECT.
            Str_Columns_Name = Get_Columns_Name("prj_" + Str_Table_Name, "")
            Str_Columns_Name_User = Get_Columns_Name(Str_Table_Name, "").Replace(Str_User_Insert, "")
            If Parameters_Prj.Id_Table > 0 Then
                ' INSERT ... SELECT matches columns by position. The prj_ column list must
                ' therefore hold, in order, the column that receives 0, the three project values,
                ' the three movement-type values, the source columns and then the user column.
                Str_INSERT = "INSERT INTO `" + Integracao.BD_Falcon.Replace("`", "") + "`.`prj_" + Str_Table_Name.Replace("`", "`") + "` (" + Str_Columns_Name + ") " + vbCrLf +
                    "(SELECT 0," + CStr(Parameters_Prj.Id_Prj) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Prj, IIf(IsNothing(Parameters_Prj.Sg_Prj), "", Parameters_Prj.Sg_Prj), False) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Prj, IIf(IsNothing(Parameters_Prj.Ds_Prj), "", Parameters_Prj.Ds_Prj), False) + ", " + CStr(Parameters_Prj.Id_Type_Prj_Movto_Iten) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Type_Prj_Movto_Iten, IIf(IsNothing(Parameters_Prj.Sg_Type_Prj_Movto_Iten), "", Parameters_Prj.Sg_Type_Prj_Movto_Iten), False) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Type_Prj_Movto_Iten, IIf(IsNothing(Parameters_Prj.Ds_Type_Prj_Movto_Iten), "", Parameters_Prj.Ds_Type_Prj_Movto_Iten), False) + ", " + Str_Columns_Name_User + Set_User_Table_Name(User_Table_Insert, "") +
                    "FROM `" + Integracao.BD_Falcon.Replace("`", "") + "`.`" + Str_Table_Name + "`  WHERE `id` = " + CStr(Parameters_Prj.Id_Table) + ")"
                ' Only the source row whose `id` equals Id_Table is selected. If no row has that
                ' id, nothing is inserted and no error is raised.
                Adodb_Connection.Execute(Str_INSERT)
            End If
            ' Existence is checked only for the prj_ "_del" table. If the source "_del" table is
            ' missing, the statement fails and the call returns False.
            If Valid_Table_Exists("prj_" + Str_Table_Name.Replace("`", "") + "_del", Integracao.BD_Falcon) Then
                Str_Columns_Name = Get_Columns_Name("prj_" + Str_Table_Name.Replace("`", "") + "_del", "")
                Str_Columns_Name_User = Get_Columns_Name(Str_Table_Name.Replace("`", "") + "_del", "").Replace(Str_User_Insert, "")
                If Parameters_Prj.Id_Table > 0 Then
                    ' The "_del" row is selected by its own `id` column, compared with the same
                    ' Id_Table as the main row.
                    Str_INSERT = "INSERT INTO `" + Integracao.BD_Falcon.Replace("`", "") + "`.`prj_" + Str_Table_Name.Replace("`", "`") + "_del` (" + Str_Columns_Name + ") " + vbCrLf +
                        "(SELECT 0," + CStr(Parameters_Prj.Id_Prj) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Prj, IIf(IsNothing(Parameters_Prj.Sg_Prj), "", Parameters_Prj.Sg_Prj), False) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Prj, IIf(IsNothing(Parameters_Prj.Ds_Prj), "", Parameters_Prj.Ds_Prj), False) + ", " + CStr(Parameters_Prj.Id_Type_Prj_Movto_Iten) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Type_Prj_Movto_Iten, IIf(IsNothing(Parameters_Prj.Sg_Type_Prj_Movto_Iten), "", Parameters_Prj.Sg_Type_Prj_Movto_Iten), False) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Type_Prj_Movto_Iten, IIf(IsNothing(Parameters_Prj.Ds_Type_Prj_Movto_Iten), "", Parameters_Prj.Ds_Type_Prj_Movto_Iten), False) + ", " + Str_Columns_Name_User + Set_User_Table_Name(User_Table_Insert, "") +
                        "FROM `" + Integracao.BD_Falcon.Replace("`", "") + "`.`" + Str_Table_Name.Replace("`", "") + "_del`  WHERE `id` = " + CStr(Parameters_Prj.Id_Table) + ")"
                    Adodb_Connection.Execute(Str_INSERT)
                End If
            End If
            ' The "_dlo" copy follows the same rules as the "_del" copy, and runs after it.
            If Valid_Table_Exists("prj_" + Str_Table_Name.Replace("`", "") + "_dlo", Integracao.BD_Falcon) Then
                Str_Columns_Name = Get_Columns_Name("prj_" + Str_Table_Name.Replace("`", "") + "_dlo", "")
                Str_Columns_Name_User = Get_Columns_Name(Str_Table_Name.Replace("`", "") + "_dlo", "").Replace(Str_User_Insert, "")
                If Parameters_Prj.Id_Table > 0 Then
                    Str_INSERT = "INSERT INTO `" + Integracao.BD_Falcon.Replace("`", "") + "`.`prj_" + Str_Table_Name.Replace("`", "`") + "_dlo` (" + Str_Columns_Name + ") " + vbCrLf +
                        "(SELECT 0," + CStr(Parameters_Prj.Id_Prj) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Prj, IIf(IsNothing(Parameters_Prj.Sg_Prj), "", Parameters_Prj.Sg_Prj), False) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Prj, IIf(IsNothing(Parameters_Prj.Ds_Prj), "", Parameters_Prj.Ds_Prj), False) + ", " + CStr(Parameters_Prj.Id_Type_Prj_Movto_Iten) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Type_Prj_Movto_Iten, IIf(IsNothing(Parameters_Prj.Sg_Type_Prj_Movto_Iten), "", Parameters_Prj.Sg_Type_Prj_Movto_Iten), False) + ", " + Set_String_MySql_Id(Parameters_Prj.Id_Type_Prj_Movto_Iten, IIf(IsNothing(Parameters_Prj.Ds_Type_Prj_Movto_Iten), "", Parameters_Prj.Ds_Type_Prj_Movto_Iten), False) + ", " + Str_Columns_Name_User + Set_User_Table_Name(User_Table_Insert, "") +
                        "FROM `" + Integracao.BD_Falcon.Replace("`", "") + "`.`" + Str_Table_Name.Replace("`", "") + "_dlo`  WHERE `id` = " + CStr(Parameters_Prj.Id_Table) + ")"
                    Adodb_Connection.Execute(Str_INSERT)
                End If
            End If
            ' True is returned even when the optional copies inserted no row.
            Return True
        Catch Ex As Exception
            With Adodb_Connection
                ' The last entry of the connection's Errors collection is reported as the database
                ' error, and only in that case is ROLLBACK sent. An exception with no connection
                ' error is shown as it is, and statements already run in this call are left in
                ' place.
                If .Errors.Count > 0 Then
                    MessageBox.Show("Erro: " & .Errors.Item(.Errors.Count - 1).Description.ToString, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    .Execute("ROLLBACK")
                Else
                    MessageBox.Show("Erro: " + Ex.Message, Default_MessageBox_System, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        End Try
        ' This is reached only through the handler, so False always means an error message has
        ' already been shown.
        Return False
    End Function
End Module
