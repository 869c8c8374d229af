' Keeps in-memory copies of the cnf_pat_* configuration tables and the tipo_bem table, and uses
' them to fill the TUC, UAR, TI, attribute and CM code and description text boxes on a form. The
' Init_Thread_* routines run the Load_* functions. Each loader reads one MySQL table through
' Clas_MySQL.Query_Consult into a new list of Clas_Patrimony rows and stores it in a shared field;
' the detail loaders also fetch id_aneel and descricao for every row from the table named in its
' table_mcpse column. Set_Field_Mcpse is the entry point: for one table name it finds each
' configured text box and fills TUC first, then UAR, then TI, and only when a TUC id was found,
' attributes and CM. Each Set_Field_* checks the sender against the configuration with a
' Valid_Field_* call, resolves an id through a Get_* and Get_*_Det pair that reads the form's id
' text box, and writes the results through Clas_Objetos. The shared lists must be loaded before
' any Set_Field_* call, or every lookup falls back to its default.
Imports ADODB
Imports Falcon_Sup

''' <summary>
''' One class serves every row kind. Instances are plain rows of one of the nine tables, and each
''' fills only the properties its constructor sets, leaving the rest at their declared defaults; all
''' the logic lives in shared members.
''' </summary>
Public Class Clas_Patrimony

#Region "Atributes Class 'Patrimony'"

    ''' <summary>
    ''' Rows of cnf_pat_tuc: which column of each table holds the id used to find a TUC, plus its
    ''' fallback id_default. Like every shared list here, an Init_Thread_* call replaces it as a
    ''' whole, and it becomes Nothing if its loader throws, which is why every reader tests it for
    ''' Nothing first.
    ''' </summary>
    Public Shared Table_Cnf_Pat_Tuc As List(Of Clas_Patrimony) = New List(Of Clas_Patrimony)
    ''' <summary>
    ''' Rows of cnf_pat_tuc_det, which map a table_name and id_table_name pair to an id_tuc, each
    ''' with the id_aneel code and descricao fetched at load time.
    ''' </summary>
    Public Shared Table_Cnf_Pat_Tuc_Det As List(Of Clas_Patrimony) = New List(Of Clas_Patrimony)
    ''' <summary>
    ''' Rows of cnf_pat_uar: the TUC-style column row plus an id_tuc. Get_Uar prefers rows for the
    ''' current TUC and falls back to rows stored with id_tuc 0.
    ''' </summary>
    Public Shared Table_Cnf_Pat_Uar As List(Of Clas_Patrimony) = New List(Of Clas_Patrimony)
    ''' <summary>
    ''' Rows of cnf_pat_uar_det, which map a table id, either for one TUC or with id_tuc 0, to an
    ''' id_uar with its fetched code and description.
    ''' </summary>
    Public Shared Table_Cnf_Pat_Uar_Det As List(Of Clas_Patrimony) = New List(Of Clas_Patrimony)
    ''' <summary>
    ''' Rows of cnf_pat_ti. Each row carries its match keys (table, column, id_table_name) together
    ''' with the resolved id_ti, code and description, so TI has no separate detail list.
    ''' </summary>
    Public Shared Table_Cnf_Pat_Ti As List(Of Clas_Patrimony) = New List(Of Clas_Patrimony)
    ''' <summary>
    ''' Rows of cnf_pat_atr: for each table, MCPSE table and TUC, the column that feeds an
    ''' attribute, with its type_attribute, value_default and rule.
    ''' </summary>
    Public Shared Table_Cnf_Pat_Atr As List(Of Clas_Patrimony) = New List(Of Clas_Patrimony)
    ''' <summary>
    ''' Rows of cnf_pat_atr_det, loaded in a fixed sort order. The getters keep the last match, so
    ''' that order decides which row wins among duplicates.
    ''' </summary>
    Public Shared Table_Cnf_Pat_Atr_Det As List(Of Clas_Patrimony) = New List(Of Clas_Patrimony)
    ''' <summary>
    ''' Rows of cnf_pat_cm. A row's own id is also the key for its description (see Get_Cm and
    ''' Get_Pat_Cm_Description).
    ''' </summary>
    Public Shared Table_Cnf_Pat_Cm As List(Of Clas_Patrimony) = New List(Of Clas_Patrimony)
    ''' <summary>
    ''' Rows of the tipo_bem table from the BD_Mcpse_Nss schema, matched by id_tuc and id_aneel,
    ''' each holding its tb_a2 to tb_a6 values.
    ''' </summary>
    Public Shared Table_Type_Property As List(Of Clas_Patrimony) = New List(Of Clas_Patrimony)

#End Region

#Region "Construction Class 'clas_Patrimony'"

    ''' <summary>
    ''' Overload used by Load_Cnf_Pat_Tuc. Every constructor is private, so instances only come from
    ''' the Load_* functions. Several overloads share a parameter count and differ only in parameter
    ''' types, so changing one type can send a loader's call to another overload. The Double id is
    ''' converted into the Long Id property.
    ''' </summary>
    Private Sub New(ByVal p_Id As Double, ByVal p_Table_Name As String, ByVal p_Table_Mcpse As String, ByVal p_Column_Name As String,
                    ByVal p_Id_Default As Integer, ByVal p_Vigencia As DateTime, ByVal p_Ativo As Boolean)

        Me.Id = p_Id
        Me.Table_Name = p_Table_Name
        Me.Table_Mcpse = p_Table_Mcpse
        Me.Column_Name = p_Column_Name
        Me.Id_Default = p_Id_Default
        Me.Vigencia = p_Vigencia
        Me.Ativo = p_Ativo

    End Sub

    ''' <summary>
    ''' Overload used by Load_Cnf_Pat_Tuc_Det. The fetched code and description are stored in the
    ''' Tuc_* properties.
    ''' </summary>
    Private Sub New(ByVal p_Id As Double, ByVal p_Table_Name As String, ByVal p_Id_Table_Name As Double, ByVal p_Table_Mcpse As String,
                    ByVal p_Id_Tuc As Integer, ByVal p_Id_Aneel As String, ByVal p_Id_Description As String, ByVal p_Vigencia As DateTime, ByVal p_Ativo As Boolean)

        Me.Id = p_Id
        Me.Table_Name = p_Table_Name
        Me.Id_Table_Name = p_Id_Table_Name
        Me.Table_Mcpse = p_Table_Mcpse
        Me.Id_Tuc = p_Id_Tuc
        Me.Tuc_Id_Aneel = p_Id_Aneel
        Me.Tuc_Description = p_Id_Description
        Me.Vigencia = p_Vigencia
        Me.Ativo = p_Ativo

    End Sub

    ''' <summary>
    ''' Overload used by Load_Cnf_Pat_Uar: the column row plus the id_tuc it applies to. It shares
    ''' its arity with the tipo_bem overload and is told apart only by the types of its second and
    ''' third parameters.
    ''' </summary>
    Private Sub New(ByVal p_Id As Double, ByVal p_Table_Name As String, ByVal p_Table_Mcpse As String, ByVal p_Column_Name As String,
                    ByVal p_Id_Default As Integer, ByVal p_Id_Tuc As Integer, ByVal p_Vigencia As DateTime, ByVal p_Ativo As Boolean)

        Me.Id = p_Id
        Me.Table_Name = p_Table_Name
        Me.Table_Mcpse = p_Table_Mcpse
        Me.Column_Name = p_Column_Name
        Me.Id_Default = p_Id_Default
        Me.Id_Tuc = p_Id_Tuc
        Me.Vigencia = p_Vigencia
        Me.Ativo = p_Ativo

    End Sub

    ''' <summary>
    ''' Overload used by Load_Cnf_Pat_Uar_Det. The code and description go to the Uar_* properties,
    ''' and the trailing Integer is the TUC the row is tied to.
    ''' </summary>
    Private Sub New(ByVal p_Id As Double, ByVal p_Table_Name As String, ByVal p_Id_Table_Name As Double, ByVal p_Table_Mcpse As String,
                    ByVal p_Id_Uar As Integer, ByVal p_Id_Aneel As String, ByVal p_Id_Description As String, ByVal p_Id_Tuc As Integer, ByVal p_Vigencia As DateTime, ByVal p_Ativo As Boolean)

        Me.Id = p_Id
        Me.Table_Name = p_Table_Name
        Me.Id_Table_Name = p_Id_Table_Name
        Me.Table_Mcpse = p_Table_Mcpse
        Me.Id_Uar = p_Id_Uar
        Me.Uar_Id_Aneel = p_Id_Aneel
        Me.Uar_Description = p_Id_Description
        Me.Id_Tuc = p_Id_Tuc
        Me.Vigencia = p_Vigencia
        Me.Ativo = p_Ativo

    End Sub

    ''' <summary>
    ''' Overload used by Load_Cnf_Pat_Ti. It differs from the UAR detail overload by taking a column
    ''' name and by placing id_table_name fifth.
    ''' </summary>
    Private Sub New(ByVal p_Id As Double, ByVal p_Table_Name As String, ByVal p_Table_Mcpse As String, ByVal p_Column_Name As String,
                    ByVal p_Id_Table_Name As Double, ByVal p_Id_Ti As Integer, ByVal p_Id_Aneel As String, ByVal p_Id_Description As String, ByVal p_Vigencia As DateTime, ByVal p_Ativo As Boolean)

        Me.Id = p_Id
        Me.Table_Name = p_Table_Name
        Me.Table_Mcpse = p_Table_Mcpse
        Me.Column_Name = p_Column_Name
        Me.Id_Table_Name = p_Id_Table_Name
        Me.Id_Ti = p_Id_Ti
        Me.Ti_Id_Aneel = p_Id_Aneel
        Me.Ti_Description = p_Id_Description
        Me.Vigencia = p_Vigencia
        Me.Ativo = p_Ativo

    End Sub

    ''' <summary>
    ''' Overload used by Load_Cnf_Pat_Atr. It carries the attribute's type, its default value and
    ''' its rule.
    ''' </summary>
    Private Sub New(ByVal p_Id As Double, ByVal p_Table_Name As String, ByVal p_Table_Mcpse As String, ByVal p_Column_Name As String,
                    ByVal p_Id_Tuc As Integer, ByVal p_Type_Attribute As String, ByVal p_Value_Default As String, p_Rule As String, ByVal p_Vigencia As DateTime, ByVal p_Ativo As Boolean)

        Me.Id = p_Id
        Me.Table_Name = p_Table_Name
        Me.Table_Mcpse = p_Table_Mcpse
        Me.Column_Name = p_Column_Name
        Me.Id_Tuc = p_Id_Tuc
        Me.Type_Attribute = p_Type_Attribute
        Me.Value_Default = p_Value_Default
        Me.Rule = p_Rule
        Me.Vigencia = p_Vigencia
        Me.Ativo = p_Ativo

    End Sub

    ''' <summary>
    ''' Overload used by Load_Cnf_Pat_Atr_Det. The code and description are stored in the Atr_*
    ''' properties.
    ''' </summary>
    Private Sub New(ByVal p_Id As Double, ByVal p_Table_Name As String, ByVal p_Id_Table_Name As Double, ByVal p_Table_Mcpse As String,
                    ByVal p_Id_Atr As Integer, ByVal p_Id_Aneel As String, ByVal p_Description As String, ByVal p_Id_Tuc As Integer, p_Rule As String, ByVal p_Vigencia As DateTime, ByVal p_Ativo As Boolean)

        Me.Id = p_Id
        Me.Table_Name = p_Table_Name
        Me.Id_Table_Name = p_Id_Table_Name
        Me.Table_Mcpse = p_Table_Mcpse
        Me.Id_Atr = p_Id_Atr
        Me.Atr_Id_Aneel = p_Id_Aneel
        Me.Atr_Description = p_Description
        Me.Id_Tuc = p_Id_Tuc
        Me.Rule = p_Rule
        Me.Vigencia = p_Vigencia
        Me.Ativo = p_Ativo

    End Sub

    ''' <summary>
    ''' Overload used by Load_Cnf_Pat_Cm. The extra description argument lands in Cm_Description,
    ''' which the loader derives from value_default.
    ''' </summary>
    Private Sub New(ByVal p_Id As Double, ByVal p_Table_Name As String, ByVal p_Table_Mcpse As String, ByVal p_Column_Name As String,
                    ByVal p_Id_Tuc As Integer, ByVal p_Type_Attribute As String, p_Value_Default As String, ByVal p_Value_Description As String, p_Rule As String, ByVal p_Vigencia As DateTime, ByVal p_Ativo As Boolean)

        Me.Id = p_Id
        Me.Table_Name = p_Table_Name
        Me.Table_Mcpse = p_Table_Mcpse
        Me.Column_Name = p_Column_Name
        Me.Id_Tuc = p_Id_Tuc
        Me.Type_Attribute = p_Type_Attribute
        Me.Value_Default = p_Value_Default
        Me.Cm_Description = p_Value_Description
        Me.Rule = p_Rule
        Me.Vigencia = p_Vigencia
        Me.Ativo = p_Ativo

    End Sub

    ''' <summary>
    ''' Overload used by Load_Mcpse_Type_Property. The id_aneel argument goes to Tp_Id_Aneel and the
    ''' five tb_aN columns to Tp_Tb_A2 through Tp_Tb_A6.
    ''' </summary>
    Private Sub New(ByVal p_Id As Double, ByVal p_Id_Aneel As String, ByVal p_Id_Tuc As Integer,
                    ByVal p_Tb_A2 As String, ByVal p_Tb_A3 As String, ByVal p_Tb_A4 As String, ByVal p_Tb_A5 As String, ByVal p_Tb_A6 As String)

        Me.Id = p_Id
        Me.Tp_Id_Aneel = p_Id_Aneel
        Me.Id_Tuc = p_Id_Tuc
        Me.Tp_Tb_A2 = p_Tb_A2
        Me.Tp_Tb_A3 = p_Tb_A3
        Me.Tp_Tb_A4 = p_Tb_A4
        Me.Tp_Tb_A5 = p_Tb_A5
        Me.Tp_Tb_A6 = p_Tb_A6

    End Sub

    ''' <summary>
    ''' Reloads all nine shared lists. Each loader queries the database itself and none reads
    ''' another list, so the order of these calls does not change the loaded data. This, or the
    ''' matching partial Init_* calls, must run before Set_Field_Mcpse for any lookup to find rows.
    ''' </summary>
    Public Shared Sub Init_Thread_Cnf_Patrimony()

        Table_Cnf_Pat_Tuc = Load_Cnf_Pat_Tuc()
        Table_Cnf_Pat_Tuc_Det = Load_Cnf_Pat_Tuc_Det()
        Table_Cnf_Pat_Uar = Load_Cnf_Pat_Uar()
        Table_Cnf_Pat_Uar_Det = Load_Cnf_Pat_Uar_Det()
        Table_Cnf_Pat_Ti = Load_Cnf_Pat_Ti()
        Table_Cnf_Pat_Atr = Load_Cnf_Pat_Atr()
        Table_Cnf_Pat_Atr_Det = Load_Cnf_Pat_Atr_Det()
        Table_Cnf_Pat_Cm = Load_Cnf_Pat_Cm()
        Table_Type_Property = Load_Mcpse_Type_Property()

    End Sub

    ''' <summary>
    ''' Refreshes only the TUC pair. Both lists are reloaded together because Set_Field_Tuc reads
    ''' the config list for the column and the detail list for the code.
    ''' </summary>
    Public Shared Sub Init_Thread_Cnf_Patrimony_Tuc()

        Table_Cnf_Pat_Tuc = Load_Cnf_Pat_Tuc()
        Table_Cnf_Pat_Tuc_Det = Load_Cnf_Pat_Tuc_Det()

    End Sub

    ''' <summary>
    ''' Refreshes the UAR pair that Set_Field_Uar reads together.
    ''' </summary>
    Public Shared Sub Init_Thread_Cnf_Patrimony_Uar()

        Table_Cnf_Pat_Uar = Load_Cnf_Pat_Uar()
        Table_Cnf_Pat_Uar_Det = Load_Cnf_Pat_Uar_Det()

    End Sub

    ''' <summary>
    ''' TI keeps config and detail in one list, so one loader is enough.
    ''' </summary>
    Public Shared Sub Init_Thread_Cnf_Patrimony_Ti()

        Table_Cnf_Pat_Ti = Load_Cnf_Pat_Ti()

    End Sub

    ''' <summary>
    ''' Refreshes the attribute pair that Set_Field_Atr reads.
    ''' </summary>
    Public Shared Sub Init_Thread_Cnf_Patrimony_Atr()

        Table_Cnf_Pat_Atr = Load_Cnf_Pat_Atr()
        Table_Cnf_Pat_Atr_Det = Load_Cnf_Pat_Atr_Det()

    End Sub

    ''' <summary>
    ''' CM descriptions are derived while loading, so a reload picks up changed value_default
    ''' values.
    ''' </summary>
    Public Shared Sub Init_Thread_Cnf_Patrimony_Cm()

        Table_Cnf_Pat_Cm = Load_Cnf_Pat_Cm()

    End Sub

    ''' <summary>
    ''' Reloads the tipo_bem rows that Get_Table_Type_Property reads.
    ''' </summary>
    Public Shared Sub Init_Thread_Cnf_Patrimony_Type_Property()

        Table_Type_Property = Load_Mcpse_Type_Property()

    End Sub

#End Region

#Region "Properties Class 'clas_Patrimony'"

    ''' <summary>
    ''' Declared Long while the constructors receive a Double, so a fractional id is rounded on
    ''' assignment. Get_Cm hands this value back as an Integer.
    ''' </summary>
    Private Property Id As Long = 0
    Private Property Table_Name As String = String.Empty
    Private Property Table_Mcpse As String = String.Empty
    Private Property Column_Name As String = String.Empty
    Private Property Id_Default As Integer = 0
    ''' <summary>
    ''' Nothing for a Date is Date.MinValue, which is also what the loaders store when vigencia is
    ''' NULL.
    ''' </summary>
    Private Property Vigencia As Date = Nothing
    ''' <summary>
    ''' Nothing for a Boolean is False, matching how the loaders treat a NULL ativo.
    ''' </summary>
    Private Property Ativo As Boolean = Nothing

    ''' <summary>
    ''' Id of the source row that a detail row matches. It is compared with the value read from the
    ''' form's id text box, which is held in a Double.
    ''' </summary>
    Private Property Id_Table_Name As Double = 0
    ''' <summary>
    ''' Used by most row kinds. In detail rows it is the resolved TUC; in config rows it is the TUC
    ''' the row applies to, and 0 when the column was NULL.
    ''' </summary>
    Private Property Id_Tuc As Integer = 0
    Private Property Tuc_Id_Aneel As String = String.Empty
    Private Property Tuc_Description As String = String.Empty

    ''' <summary>
    ''' UAR detail fields: the resolved id and the code and description fetched at load time.
    ''' </summary>
    Private Property Id_Uar As Integer = 0
    Private Property Uar_Id_Aneel As String = String.Empty
    Private Property Uar_Description As String = String.Empty

    ''' <summary>
    ''' TI fields, filled from cnf_pat_ti and the table named in its table_mcpse.
    ''' </summary>
    Private Property Id_Ti As Integer = 0
    Private Property Ti_Id_Aneel As String = String.Empty
    Private Property Ti_Description As String = String.Empty

    ''' <summary>
    ''' Attribute detail fields, filled only by Load_Cnf_Pat_Atr_Det.
    ''' </summary>
    Private Property Id_Atr As Integer = 0
    Private Property Atr_Id_Aneel As String = String.Empty
    Private Property Atr_Description As String = String.Empty

    ''' <summary>
    ''' Derived description of a CM row: "NA" or empty, depending on value_default.
    ''' </summary>
    Private Property Cm_Description As String = String.Empty

    ''' <summary>
    ''' Used to build the target field names Txt_&lt;Type&gt; and Txt_Ds_&lt;Type&gt; in
    ''' Set_Field_Atr and Set_Field_Cm.
    ''' </summary>
    Private Property Type_Attribute As String = String.Empty
    ''' <summary>
    ''' For CM rows this is the code written to the form, and the value "999" also sets the
    ''' description to "NA".
    ''' </summary>
    Private Property Value_Default As String = String.Empty

    ''' <summary>
    ''' Loaded from the rule column of the attribute tables and the CM table; NULL becomes an empty
    ''' string.
    ''' </summary>
    Private Property Rule As String = String.Empty

    ''' <summary>
    ''' The tipo_bem id_aneel, "00" when NULL. Get_Table_Type_Property compares it with its Id_A1
    ''' argument.
    ''' </summary>
    Private Property Tp_Id_Aneel As String = String.Empty

    ''' <summary>
    ''' The tb_a2 to tb_a6 columns of tipo_bem. Get_Table_Type_Property picks one of them by the
    ''' strings "a2" to "a6".
    ''' </summary>
    Private Property Tp_Tb_A2 As String = String.Empty
    Private Property Tp_Tb_A3 As String = String.Empty
    Private Property Tp_Tb_A4 As String = String.Empty
    Private Property Tp_Tb_A5 As String = String.Empty
    Private Property Tp_Tb_A6 As String = String.Empty

#End Region

#Region "Loads Class 'clas_Patrimony'"

    ''' <summary>
    ''' Reads every row of cnf_pat_tuc from the BD_Falcon schema into a new list. It returns an
    ''' empty list when the query call reports failure, when the recordset is not open or when it
    ''' has no rows. It returns Nothing when any exception is raised, so callers must handle both
    ''' outcomes.
    ''' </summary>
    Private Shared Function Load_Cnf_Pat_Tuc() As IEnumerable(Of Clas_Patrimony)
        Dim M_Id As Long = 0
        Dim M_Table_Name As String = String.Empty
        Dim M_Coluna_Name As String = String.Empty
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Id_Default As Integer = 0
        Dim M_Vigencia As Date = Nothing
        Dim M_Ativo As Boolean = Nothing
        Dim M_List As New List(Of Clas_Patrimony)
        ' Backticks are removed from the configured schema name before it is wrapped in backticks,
        ' so a backtick in the name is dropped instead of ending the quoted identifier.
        Dim M_SQL As String = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_pat_tuc`"
        Dim M_Recordset As ADODB.Recordset = New ADODB.Recordset
        Try
            ' Query_Consult fills the recordset passed to it. A False result skips reading and
            ' returns the empty list.
            If Clas_MySQL.Query_Consult(M_SQL, M_Recordset, True, True) = True Then
                With M_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        ' Rows are read only when RecordCount is positive. ADO reports -1 when a
                        ' cursor cannot count its rows, and that would also skip the loop.
                        If .RecordCount > 0 Then
                            While .EOF = False
                                ' IIf evaluates both branches, so each field is read twice even
                                ' when it is NULL. The Object result is converted implicitly to
                                ' the local's type; for example, a NULL id becomes 0.
                                M_Id = IIf(IsDBNull(M_Recordset.Fields("id").Value) = True, 0, M_Recordset.Fields("id").Value)
                                M_Table_Name = IIf(IsDBNull(M_Recordset.Fields("table_name").Value) = True, "", M_Recordset.Fields("table_name").Value)
                                M_Table_Mcpse = IIf(IsDBNull(M_Recordset.Fields("table_mcpse").Value) = True, "", M_Recordset.Fields("table_mcpse").Value)
                                M_Coluna_Name = IIf(IsDBNull(M_Recordset.Fields("column_name").Value) = True, "", M_Recordset.Fields("column_name").Value)
                                M_Id_Default = IIf(IsDBNull(M_Recordset.Fields("id_default").Value) = True, 0, M_Recordset.Fields("id_default").Value)
                                ' A NULL vigencia stores Nothing, which is Date.MinValue.
                                M_Vigencia = IIf(IsDBNull(M_Recordset.Fields("vigencia").Value) = True, Nothing, M_Recordset.Fields("vigencia").Value)
                                M_Ativo = IIf(IsDBNull(M_Recordset.Fields("ativo").Value) = True, False, M_Recordset.Fields("ativo").Value)
                                ' Each database row becomes its own object. The list is never
                                ' de-duplicated, so repeated config rows all stay and the getters
                                ' later use the last one.
                                M_List.Add(New Clas_Patrimony(M_Id, M_Table_Name, M_Table_Mcpse, M_Coluna_Name, M_Id_Default, M_Vigencia, M_Ativo))
                                M_Recordset.MoveNext()
                            End While
                        End If
                        ' The recordset is closed only when it was open; the Finally block just
                        ' drops the reference.
                        M_Recordset.Close()
                    End If
                End With
            End If
            ' The returned reference is taken before Finally runs, so setting M_List to Nothing
            ' there does not empty the caller's list.
            Return M_List
        Catch ex As Exception
            ' Any exception, including one raised by a missing column name, yields Nothing, and
            ' the Init_Thread_* routines store that as the shared list.
            Return Nothing
        Finally
            M_Recordset = Nothing
            M_List = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the same read loop as Load_Cnf_Pat_Tuc, on cnf_pat_tuc_det, and adds two lookups per
    ''' row. They fetch id_aneel and descricao for the row's id_tuc from the table named in
    ''' table_mcpse, in the BD_Mcpse_Nss schema. A table of N rows therefore issues 2N extra
    ''' queries, and every table_mcpse must name a table that has both columns.
    ''' </summary>
    Private Shared Function Load_Cnf_Pat_Tuc_Det() As IEnumerable(Of Clas_Patrimony)
        Dim M_Id As Long = 0
        Dim M_Table_Name As String = String.Empty
        Dim M_Id_Table_Name As Double = 0
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Id_Tuc As Integer = 0
        Dim M_Id_Aneel As String = String.Empty
        Dim M_Id_Description As String = String.Empty
        Dim M_Vigencia As Date = Nothing
        Dim M_Ativo As Boolean = Nothing
        Dim M_List As New List(Of Clas_Patrimony)
        Dim M_SQL As String = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_pat_tuc_det`"
        Dim M_Recordset As ADODB.Recordset = New ADODB.Recordset
        Try
            If Clas_MySQL.Query_Consult(M_SQL, M_Recordset, True, True) = True Then
                With M_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While .EOF = False
                                M_Id = IIf(IsDBNull(M_Recordset.Fields("id").Value) = True, 0, M_Recordset.Fields("id").Value)
                                M_Table_Name = IIf(IsDBNull(M_Recordset.Fields("table_name").Value) = True, "", M_Recordset.Fields("table_name").Value)
                                M_Id_Table_Name = IIf(IsDBNull(M_Recordset.Fields("id_table_name").Value) = True, 0, M_Recordset.Fields("id_table_name").Value)
                                M_Table_Mcpse = IIf(IsDBNull(M_Recordset.Fields("table_mcpse").Value) = True, "", M_Recordset.Fields("table_mcpse").Value)
                                M_Id_Tuc = IIf(IsDBNull(M_Recordset.Fields("id_tuc").Value) = True, 0, M_Recordset.Fields("id_tuc").Value)
                                M_Vigencia = IIf(IsDBNull(M_Recordset.Fields("vigencia").Value) = True, Nothing, M_Recordset.Fields("vigencia").Value)
                                M_Ativo = IIf(IsDBNull(M_Recordset.Fields("ativo").Value) = True, False, M_Recordset.Fields("ativo").Value)
                                ' The TUC lookup passes "000" where every other detail loader
                                ' passes an empty string in the same argument. The id is
                                ' concatenated straight into the condition; for example, id_tuc 15
                                ' gives `id` = 15.
                                M_Id_Aneel = Get_Value_Field_Table("`id_aneel`", "`" & M_Table_Mcpse & "`", "`id` = " & M_Id_Tuc, "000", Clas_Main.Integracao.BD_Mcpse_Nss, False, False)
                                M_Id_Description = Get_Value_Field_Table("`descricao`", "`" & M_Table_Mcpse & "`", "`id` = " & M_Id_Tuc, "", Clas_Main.Integracao.BD_Mcpse_Nss, False, False)
                                M_List.Add(New Clas_Patrimony(M_Id, M_Table_Name, M_Id_Table_Name, M_Table_Mcpse, M_Id_Tuc, M_Id_Aneel, M_Id_Description, M_Vigencia, M_Ativo))
                                M_Recordset.MoveNext()
                            End While
                        End If
                        M_Recordset.Close()
                    End If
                End With
            End If

            Return M_List

        Catch ex As Exception
            Return Nothing
        Finally
            M_Recordset = Nothing
            M_List = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads cnf_pat_uar. Unlike the TUC config it keeps id_tuc, which Get_Uar and Set_Field_Mcpse
    ''' use to pick rows per TUC.
    ''' </summary>
    Private Shared Function Load_Cnf_Pat_Uar() As IEnumerable(Of Clas_Patrimony)

        Dim M_Id As Long = 0
        Dim M_Table_Name As String = String.Empty
        Dim M_Column_Name As String = String.Empty
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Id_Default As Integer = 0
        Dim M_Id_Tuc As Integer = 0
        Dim M_Vigencia As Date = Nothing
        Dim M_Ativo As Boolean = Nothing
        Dim M_List As New List(Of Clas_Patrimony)
        Dim M_SQL As String = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_pat_uar`"
        Dim M_Recordset As ADODB.Recordset = New ADODB.Recordset
        Try
            If Clas_MySQL.Query_Consult(M_SQL, M_Recordset, True, True) = True Then
                With M_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While .EOF = False
                                M_Id = IIf(IsDBNull(M_Recordset.Fields("id").Value) = True, 0, M_Recordset.Fields("id").Value)
                                M_Table_Name = IIf(IsDBNull(M_Recordset.Fields("table_name").Value) = True, "", M_Recordset.Fields("table_name").Value)
                                M_Table_Mcpse = IIf(IsDBNull(M_Recordset.Fields("table_mcpse").Value) = True, "", M_Recordset.Fields("table_mcpse").Value)
                                M_Column_Name = IIf(IsDBNull(M_Recordset.Fields("column_name").Value) = True, "", M_Recordset.Fields("column_name").Value)
                                M_Id_Default = IIf(IsDBNull(M_Recordset.Fields("id_default").Value) = True, 0, M_Recordset.Fields("id_default").Value)
                                M_Id_Tuc = IIf(IsDBNull(M_Recordset.Fields("id_tuc").Value) = True, 0, M_Recordset.Fields("id_tuc").Value)
                                M_Vigencia = IIf(IsDBNull(M_Recordset.Fields("vigencia").Value) = True, Nothing, M_Recordset.Fields("vigencia").Value)
                                M_Ativo = IIf(IsDBNull(M_Recordset.Fields("ativo").Value) = True, False, M_Recordset.Fields("ativo").Value)
                                M_List.Add(New Clas_Patrimony(M_Id, M_Table_Name, M_Table_Mcpse, M_Column_Name, M_Id_Default, M_Id_Tuc, M_Vigencia, M_Ativo))
                                M_Recordset.MoveNext()
                            End While
                        End If
                        M_Recordset.Close()
                    End If
                End With
            End If
            Return M_List
        Catch ex As Exception
            Return Nothing
        Finally
            M_Recordset = Nothing
            M_List = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads cnf_pat_uar_det. For each row it fetches the code and description keyed by id_uar, not
    ''' id_tuc, from the table in table_mcpse; id_tuc is kept only as a match key.
    ''' </summary>
    Private Shared Function Load_Cnf_Pat_Uar_Det() As IEnumerable(Of Clas_Patrimony)
        Dim M_Id As Long = 0
        Dim M_Table_Name As String = String.Empty
        Dim M_Id_Table_Name As Double = 0
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Id_Uar As Integer = 0
        Dim M_Id_Aneel As String = String.Empty
        Dim M_Id_Description As String = String.Empty
        Dim M_Id_Tuc As Integer = 0
        Dim M_Vigencia As Date = Nothing
        Dim M_Ativo As Boolean = Nothing
        Dim M_List As New List(Of Clas_Patrimony)
        Dim M_SQL As String = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_pat_uar_det`"
        Dim M_Recordset As ADODB.Recordset = New ADODB.Recordset
        Try
            If Clas_MySQL.Query_Consult(M_SQL, M_Recordset, True, True) = True Then
                With M_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While .EOF = False
                                M_Id = IIf(IsDBNull(M_Recordset.Fields("id").Value) = True, 0, M_Recordset.Fields("id").Value)
                                M_Table_Name = IIf(IsDBNull(M_Recordset.Fields("table_name").Value) = True, "", M_Recordset.Fields("table_name").Value)
                                M_Id_Table_Name = IIf(IsDBNull(M_Recordset.Fields("id_table_name").Value) = True, 0, M_Recordset.Fields("id_table_name").Value)
                                M_Table_Mcpse = IIf(IsDBNull(M_Recordset.Fields("table_mcpse").Value) = True, "", M_Recordset.Fields("table_mcpse").Value)
                                M_Id_Uar = IIf(IsDBNull(M_Recordset.Fields("id_uar").Value) = True, 0, M_Recordset.Fields("id_uar").Value)
                                M_Id_Tuc = IIf(IsDBNull(M_Recordset.Fields("id_tuc").Value) = True, 0, M_Recordset.Fields("id_tuc").Value)
                                M_Vigencia = IIf(IsDBNull(M_Recordset.Fields("vigencia").Value) = True, Nothing, M_Recordset.Fields("vigencia").Value)
                                M_Ativo = IIf(IsDBNull(M_Recordset.Fields("ativo").Value) = True, False, M_Recordset.Fields("ativo").Value)
                                ' Both lookups use the row's id_uar against the same table, so
                                ' id_uar 3 reads the row with `id` = 3 twice, once per column.
                                M_Id_Aneel = Get_Value_Field_Table("`id_aneel`", "`" & M_Table_Mcpse & "`", "`id` = " & M_Id_Uar, "", Clas_Main.Integracao.BD_Mcpse_Nss, False, False)
                                M_Id_Description = Get_Value_Field_Table("`descricao`", "`" & M_Table_Mcpse & "`", "`id` = " & M_Id_Uar, "", Clas_Main.Integracao.BD_Mcpse_Nss, False, False)
                                M_List.Add(New Clas_Patrimony(M_Id, M_Table_Name, M_Id_Table_Name, M_Table_Mcpse, M_Id_Uar, M_Id_Aneel, M_Id_Description, M_Id_Tuc, M_Vigencia, M_Ativo))
                                M_Recordset.MoveNext()
                            End While
                        End If
                        M_Recordset.Close()
                    End If
                End With
            End If
            Return M_List
        Catch ex As Exception
            Return Nothing
        Finally
            M_Recordset = Nothing
            M_List = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads cnf_pat_ti and resolves each row's id_ti to its code and description during loading,
    ''' so one list serves as both config and detail.
    ''' </summary>
    Private Shared Function Load_Cnf_Pat_Ti() As IEnumerable(Of Clas_Patrimony)
        Dim M_Id As Long = 0
        Dim M_Table_Name As String = String.Empty
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Column_Name As String = String.Empty
        Dim M_Id_Table_Name As Double = 0
        Dim M_Id_Ti As Integer = 0
        Dim M_Id_Aneel As String = String.Empty
        Dim M_Id_Description As String = String.Empty
        Dim M_Vigencia As Date = Nothing
        Dim M_Ativo As Boolean = Nothing
        Dim M_List As New List(Of Clas_Patrimony)
        Dim M_SQL As String = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_pat_ti`"
        Dim M_Recordset As ADODB.Recordset = New ADODB.Recordset
        Try
            If Clas_MySQL.Query_Consult(M_SQL, M_Recordset, True, True) = True Then
                With M_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While .EOF = False
                                M_Id = IIf(IsDBNull(M_Recordset.Fields("id").Value) = True, 0, M_Recordset.Fields("id").Value)
                                M_Table_Name = IIf(IsDBNull(M_Recordset.Fields("table_name").Value) = True, "", M_Recordset.Fields("table_name").Value)
                                M_Table_Mcpse = IIf(IsDBNull(M_Recordset.Fields("table_mcpse").Value) = True, "", M_Recordset.Fields("table_mcpse").Value)
                                M_Column_Name = IIf(IsDBNull(M_Recordset.Fields("column_name").Value) = True, "", M_Recordset.Fields("column_name").Value)
                                M_Id_Table_Name = IIf(IsDBNull(M_Recordset.Fields("id_table_name").Value) = True, 0, M_Recordset.Fields("id_table_name").Value)
                                M_Id_Ti = IIf(IsDBNull(M_Recordset.Fields("id_ti").Value) = True, 0, M_Recordset.Fields("id_ti").Value)
                                M_Vigencia = IIf(IsDBNull(M_Recordset.Fields("vigencia").Value) = True, Nothing, M_Recordset.Fields("vigencia").Value)
                                M_Ativo = IIf(IsDBNull(M_Recordset.Fields("ativo").Value) = True, False, M_Recordset.Fields("ativo").Value)
                                M_Id_Aneel = Get_Value_Field_Table("`id_aneel`", "`" & M_Table_Mcpse & "`", "`id` = " & M_Id_Ti, "", Clas_Main.Integracao.BD_Mcpse_Nss, False, False)
                                M_Id_Description = Get_Value_Field_Table("`descricao`", "`" & M_Table_Mcpse & "`", "`id` = " & M_Id_Ti, "", Clas_Main.Integracao.BD_Mcpse_Nss, False, False)
                                M_List.Add(New Clas_Patrimony(M_Id, M_Table_Name, M_Table_Mcpse, M_Column_Name, M_Id_Table_Name, M_Id_Ti, M_Id_Aneel, M_Id_Description, M_Vigencia, M_Ativo))
                                M_Recordset.MoveNext()
                            End While
                        End If
                        M_Recordset.Close()
                    End If
                End With
            End If
            Return M_List
        Catch ex As Exception
            Return Nothing
        Finally
            M_Recordset = Nothing
            M_List = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads cnf_pat_atr with no extra lookups. NULL text columns become empty strings and NULL
    ''' numbers become 0.
    ''' </summary>
    Private Shared Function Load_Cnf_Pat_Atr() As IEnumerable(Of Clas_Patrimony)

        Dim M_Id As Long = 0
        Dim M_Table_Name As String = String.Empty
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Column_Name As String = String.Empty
        Dim M_Id_Tuc As Integer = 0
        Dim M_Type_Attribute As String = String.Empty
        Dim M_Value_Default As String = String.Empty
        Dim M_Rule As String = String.Empty
        Dim M_Vigencia As Date = Nothing
        Dim M_Ativo As Boolean = Nothing
        Dim M_List As New List(Of Clas_Patrimony)
        Dim M_SQL As String = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_pat_atr`"
        Dim M_Recordset As ADODB.Recordset = New ADODB.Recordset
        Try
            If Clas_MySQL.Query_Consult(M_SQL, M_Recordset, True, True) = True Then
                With M_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While .EOF = False
                                M_Id = IIf(IsDBNull(M_Recordset.Fields("id").Value) = True, 0, M_Recordset.Fields("id").Value)
                                M_Table_Name = IIf(IsDBNull(M_Recordset.Fields("table_name").Value) = True, "", M_Recordset.Fields("table_name").Value)
                                M_Table_Mcpse = IIf(IsDBNull(M_Recordset.Fields("table_mcpse").Value) = True, "", M_Recordset.Fields("table_mcpse").Value)
                                M_Column_Name = IIf(IsDBNull(M_Recordset.Fields("column_name").Value) = True, "", M_Recordset.Fields("column_name").Value)
                                M_Id_Tuc = IIf(IsDBNull(M_Recordset.Fields("id_tuc").Value) = True, 0, M_Recordset.Fields("id_tuc").Value)
                                M_Type_Attribute = IIf(IsDBNull(M_Recordset.Fields("type_attribute").Value) = True, "", M_Recordset.Fields("type_attribute").Value)
                                M_Value_Default = IIf(IsDBNull(M_Recordset.Fields("value_default").Value) = True, "", M_Recordset.Fields("value_default").Value)
                                M_Rule = IIf(IsDBNull(M_Recordset.Fields("rule").Value) = True, "", M_Recordset.Fields("rule").Value)
                                M_Vigencia = IIf(IsDBNull(M_Recordset.Fields("vigencia").Value) = True, Nothing, M_Recordset.Fields("vigencia").Value)
                                M_Ativo = IIf(IsDBNull(M_Recordset.Fields("ativo").Value) = True, False, M_Recordset.Fields("ativo").Value)
                                M_List.Add(New Clas_Patrimony(M_Id, M_Table_Name, M_Table_Mcpse, M_Column_Name, M_Id_Tuc, M_Type_Attribute, M_Value_Default, M_Rule, M_Vigencia, M_Ativo))
                                M_Recordset.MoveNext()
                            End While
                        End If
                        M_Recordset.Close()
                    End If
                End With
            End If
            Return M_List
        Catch ex As Exception
            Return Nothing
        Finally
            M_Recordset = Nothing
            M_List = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads cnf_pat_atr_det and fetches the code and description keyed by id_atr from each row's
    ''' table_mcpse.
    ''' </summary>
    Private Shared Function Load_Cnf_Pat_Atr_Det() As IEnumerable(Of Clas_Patrimony)

        Dim M_Id As Long = 0
        Dim M_Table_Name As String = String.Empty
        Dim M_Id_Table_Name As Double = 0
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Id_Atr As Integer = 0
        Dim M_Id_Aneel As String = String.Empty
        Dim M_Id_Description As String = String.Empty
        Dim M_Id_Tuc As Integer = 0
        Dim M_Rule As String = String.Empty
        Dim M_Vigencia As Date = Nothing
        Dim M_Ativo As Boolean = Nothing
        Dim M_List As New List(Of Clas_Patrimony)
        ' Fixes the list order by table_mcpse, id_atr and table_name. Rows equal in all three keep
        ' the server's order, so only those can change which duplicate the last-match getters
        ' return.
        Dim M_SQL As String = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_pat_atr_det` " &
                              "ORDER BY `table_mcpse` ASC, `id_atr` ASC, `table_name` ASC"
        ' The unqualified Recordset resolves through the Imports ADODB line to the same
        ' ADODB.Recordset type.
        Dim M_Recordset As ADODB.Recordset = New Recordset
        Try
            If Clas_MySQL.Query_Consult(M_SQL, M_Recordset, True, True) = True Then
                With M_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While .EOF = False
                                M_Id = IIf(IsDBNull(M_Recordset.Fields("id").Value) = True, 0, M_Recordset.Fields("id").Value)
                                M_Table_Name = IIf(IsDBNull(M_Recordset.Fields("table_name").Value) = True, "", M_Recordset.Fields("table_name").Value)
                                M_Id_Table_Name = IIf(IsDBNull(M_Recordset.Fields("id_table_name").Value) = True, 0, M_Recordset.Fields("id_table_name").Value)
                                M_Table_Mcpse = IIf(IsDBNull(M_Recordset.Fields("table_mcpse").Value) = True, "", M_Recordset.Fields("table_mcpse").Value)
                                M_Id_Atr = IIf(IsDBNull(M_Recordset.Fields("id_atr").Value) = True, 0, M_Recordset.Fields("id_atr").Value)
                                M_Id_Tuc = IIf(IsDBNull(M_Recordset.Fields("id_tuc").Value) = True, 0, M_Recordset.Fields("id_tuc").Value)
                                M_Rule = IIf(IsDBNull(M_Recordset.Fields("rule").Value) = True, "", M_Recordset.Fields("rule").Value)
                                M_Vigencia = IIf(IsDBNull(M_Recordset.Fields("vigencia").Value) = True, Nothing, M_Recordset.Fields("vigencia").Value)
                                M_Ativo = IIf(IsDBNull(M_Recordset.Fields("ativo").Value) = True, False, M_Recordset.Fields("ativo").Value)
                                M_Id_Aneel = Get_Value_Field_Table("`id_aneel`", "`" & M_Table_Mcpse & "`", "`id` = " & M_Id_Atr, "", Clas_Main.Integracao.BD_Mcpse_Nss, False, False)
                                M_Id_Description = Get_Value_Field_Table("`descricao`", "`" & M_Table_Mcpse & "`", "`id` = " & M_Id_Atr, "", Clas_Main.Integracao.BD_Mcpse_Nss, False, False)
                                ' The argument order must follow the eleven-parameter attribute
                                ' detail overload: id_table_name third, id_atr fifth, id_tuc
                                ' eighth and rule ninth.
                                M_List.Add(
                                    New Clas_Patrimony(
                                        M_Id, M_Table_Name, M_Id_Table_Name, M_Table_Mcpse, M_Id_Atr, M_Id_Aneel, M_Id_Description, M_Id_Tuc, M_Rule, M_Vigencia, M_Ativo))
                                M_Recordset.MoveNext()
                            End While
                        End If
                        M_Recordset.Close()
                    End If
                End With
            End If
            Return M_List
        Catch ex As Exception
            Return Nothing
        Finally
            M_Recordset = Nothing
            M_List = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads cnf_pat_cm and derives each row's description from value_default instead of querying
    ''' another table.
    ''' </summary>
    Private Shared Function Load_Cnf_Pat_Cm() As IEnumerable(Of Clas_Patrimony)
        Dim M_Id As Long = 0
        Dim M_Table_Name As String = String.Empty
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Column_Name As String = String.Empty
        Dim M_Id_Tuc As Integer = 0
        Dim M_Type_Attribute As String = String.Empty
        Dim M_Value_Default As String = String.Empty
        Dim M_Value_Description As String = String.Empty
        Dim M_Rule As String = String.Empty
        Dim M_Vigencia As Date = Nothing
        Dim M_Ativo As Boolean = Nothing
        Dim M_List As New List(Of Clas_Patrimony)
        Dim M_SQL As String = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`cnf_pat_cm`"
        Dim M_Recordset As ADODB.Recordset = New Recordset
        Try
            If Clas_MySQL.Query_Consult(M_SQL, M_Recordset, True, True) = True Then
                With M_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While .EOF = False
                                M_Id = IIf(IsDBNull(M_Recordset.Fields("id").Value) = True, 0, M_Recordset.Fields("id").Value)
                                M_Table_Name = IIf(IsDBNull(M_Recordset.Fields("table_name").Value) = True, "", M_Recordset.Fields("table_name").Value)
                                M_Table_Mcpse = IIf(IsDBNull(M_Recordset.Fields("table_mcpse").Value) = True, "", M_Recordset.Fields("table_mcpse").Value)
                                M_Column_Name = IIf(IsDBNull(M_Recordset.Fields("column_name").Value) = True, "", M_Recordset.Fields("column_name").Value)
                                M_Id_Tuc = IIf(IsDBNull(M_Recordset.Fields("id_tuc").Value) = True, 0, M_Recordset.Fields("id_tuc").Value)
                                M_Type_Attribute = IIf(IsDBNull(M_Recordset.Fields("type_attribute").Value) = True, "", M_Recordset.Fields("type_attribute").Value)
                                M_Value_Default = IIf(IsDBNull(M_Recordset.Fields("value_default").Value) = True, "", M_Recordset.Fields("value_default").Value)
                                ' Only the exact string "999" maps to "NA". Any other default,
                                ' including "0999" or " 999", gets an empty description.
                                If M_Value_Default = "999" Then
                                    M_Value_Description = "NA"
                                Else
                                    M_Value_Description = ""
                                End If
                                M_Rule = IIf(IsDBNull(M_Recordset.Fields("rule").Value) = True, "", M_Recordset.Fields("rule").Value)
                                M_Vigencia = IIf(IsDBNull(M_Recordset.Fields("vigencia").Value) = True, Nothing, M_Recordset.Fields("vigencia").Value)
                                M_Ativo = IIf(IsDBNull(M_Recordset.Fields("ativo").Value) = True, False, M_Recordset.Fields("ativo").Value)
                                M_List.Add(New Clas_Patrimony(
                                           M_Id, M_Table_Name, M_Table_Mcpse, M_Column_Name, M_Id_Tuc, M_Type_Attribute, M_Value_Default, M_Value_Description, M_Rule, M_Vigencia, M_Ativo))
                                M_Recordset.MoveNext()
                            End While
                        End If
                        M_Recordset.Close()
                    End If
                End With
            End If
            Return M_List
        Catch ex As Exception
            Return Nothing
        Finally
            M_Recordset = Nothing
            M_List = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the tipo_bem table from the BD_Mcpse_Nss schema, not BD_Falcon, ordered by id_tuc,
    ''' id_aneel and id, so the last-match lookup returns the row with the highest id for a given
    ''' pair.
    ''' </summary>
    Private Shared Function Load_Mcpse_Type_Property() As IEnumerable(Of Clas_Patrimony)

        Dim M_Id As Double = 0
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Id_Tuc As Integer = 0
        Dim M_TB_A2 As String = String.Empty
        Dim M_TB_A3 As String = String.Empty
        Dim M_TB_A4 As String = String.Empty
        Dim M_TB_A5 As String = String.Empty
        Dim M_TB_A6 As String = String.Empty
        Dim M_List As New List(Of Clas_Patrimony)
        Dim M_SQL As String = "SELECT * FROM `" & Clas_Main.Integracao.BD_Mcpse_Nss.Replace("`", "") & "`.`tipo_bem` ORDER BY `id_tuc` ASC, `id_aneel` ASC, `id` ASC"
        Dim M_Recordset As ADODB.Recordset = New Recordset
        Try
            If Clas_MySQL.Query_Consult(M_SQL, M_Recordset, True, True) = True Then
                With M_Recordset
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        If .RecordCount > 0 Then
                            While .EOF = False
                                M_Id = IIf(IsDBNull(M_Recordset.Fields("id").Value) = True, 0, M_Recordset.Fields("id").Value)
                                ' The local named M_Table_Mcpse holds id_aneel here and is passed
                                ' into the Tp_Id_Aneel slot. A NULL code becomes "00".
                                M_Table_Mcpse = IIf(IsDBNull(M_Recordset.Fields("id_aneel").Value) = True, "00", M_Recordset.Fields("id_aneel").Value)
                                M_Id_Tuc = IIf(IsDBNull(M_Recordset.Fields("id_tuc").Value) = True, 0, M_Recordset.Fields("id_tuc").Value)
                                M_TB_A2 = IIf(IsDBNull(M_Recordset.Fields("tb_a2").Value) = True, "", M_Recordset.Fields("tb_a2").Value)
                                M_TB_A3 = IIf(IsDBNull(M_Recordset.Fields("tb_a3").Value) = True, "", M_Recordset.Fields("tb_a3").Value)
                                M_TB_A4 = IIf(IsDBNull(M_Recordset.Fields("tb_a4").Value) = True, "", M_Recordset.Fields("tb_a4").Value)
                                M_TB_A5 = IIf(IsDBNull(M_Recordset.Fields("tb_a5").Value) = True, "", M_Recordset.Fields("tb_a5").Value)
                                M_TB_A6 = IIf(IsDBNull(M_Recordset.Fields("tb_a6").Value) = True, "", M_Recordset.Fields("tb_a6").Value)
                                M_List.Add(New Clas_Patrimony(
                                       M_Id, M_Table_Mcpse, M_Id_Tuc, M_TB_A2, M_TB_A3, M_TB_A4, M_TB_A5, M_TB_A6))
                                M_Recordset.MoveNext()
                            End While
                        End If
                        M_Recordset.Close()
                    End If
                End With
            End If
            Return M_List
        Catch ex As Exception
            Return Nothing
        Finally
            M_Recordset = Nothing
            M_List = Nothing
        End Try
    End Function

#End Region

#Region "Gets of Class 'Patrimony'"

    ''' <summary>
    ''' Returns the code of the last Tuc_Det row with this id_tuc, padded on the left with zeros to
    ''' three characters. For example, "7" gives "007", "123" stays as it is, and no match gives
    ''' "000".
    ''' </summary>
    Private Shared Function Get_Pat_Tuc_Det_Id_Aneel(ByVal Id_Tuc As Integer) As String
        Dim M_Id_Aneel As String = "000"
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Tuc_Det Is Nothing = False Then
            M_List = Table_Cnf_Pat_Tuc_Det.FindAll(Function(p) p.Id_Tuc = Id_Tuc)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Aneel = M_Patrimony.Tuc_Id_Aneel
                Next
            End If
        End If
        ' PadLeft never shortens, so a code longer than three characters is returned unchanged.
        Return M_Id_Aneel.PadLeft(3, "0"c)
    End Function

    ''' <summary>
    ''' Matches on both id_uar and id_tuc and returns the last row's code without padding. No match
    ''' gives an empty string.
    ''' </summary>
    Private Shared Function Get_Pat_Uar_Det_Id_Aneel(ByVal Id_Uar As Integer, ByVal Id_Tuc As Integer) As String
        Dim M_Id_Aneel As String = ""
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Uar_Det Is Nothing = False Then
            M_List = Table_Cnf_Pat_Uar_Det.FindAll(Function(p) p.Id_Uar = Id_Uar AndAlso
                                                               p.Id_Tuc = Id_Tuc)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Aneel = M_Patrimony.Uar_Id_Aneel
                Next
            End If
        End If
        Return M_Id_Aneel
    End Function

    ''' <summary>
    ''' Pads to two digits: a code of "5" gives "05", and no match gives "00".
    ''' </summary>
    Private Shared Function Get_Pat_Ti_Id_Aneel(ByVal Id_Ti As Integer) As String
        Dim M_Id_Aneel As String = "00"
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Ti Is Nothing = False Then
            M_List = Table_Cnf_Pat_Ti.FindAll(Function(p) p.Id_Ti = Id_Ti)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Aneel = M_Patrimony.Ti_Id_Aneel
                Next
            End If
        End If
        ' PadLeft only adds zeros; a code of "123" is returned as "123".
        Return M_Id_Aneel.PadLeft(2, "0"c)
    End Function

    ''' <summary>
    ''' Matches on all four keys. Table_Name here is the normalized column name that Set_Field_Atr
    ''' passes, not the form's table. The result is padded to two digits and is "00" when nothing
    ''' matches.
    ''' </summary>
    Private Shared Function Get_Pat_Atr_Det_Id_Aneel(ByVal Id_Atr As Integer, ByVal Id_Tuc As Integer, ByVal Table_Name As String, ByVal Table_Mcpse As String) As String
        Dim M_Id_Aneel As String = "00"
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Atr_Det Is Nothing = False Then
            M_List = Table_Cnf_Pat_Atr_Det.FindAll(Function(p) p.Id_Atr = Id_Atr AndAlso
                                                                p.Id_Tuc = Id_Tuc AndAlso
                                                                p.Table_Name = Table_Name AndAlso
                                                                p.Table_Mcpse = Table_Mcpse)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Aneel = M_Patrimony.Atr_Id_Aneel
                Next
            End If
        End If


        Return M_Id_Aneel.PadLeft(2, "0"c)
    End Function

    ''' <summary>
    ''' Description counterpart of Get_Pat_Tuc_Det_Id_Aneel, using the same key and the same
    ''' last-match rule. Returns an empty string when nothing matches.
    ''' </summary>
    Private Shared Function Get_Pat_Tuc_Det_Description(ByVal Id_Tuc As Integer) As String
        Dim M_Id_Description As String = ""
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Tuc_Det Is Nothing = False Then
            M_List = Table_Cnf_Pat_Tuc_Det.FindAll(Function(p) p.Id_Tuc = Id_Tuc)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Description = M_Patrimony.Tuc_Description
                Next
            End If
        End If
        Return M_Id_Description
    End Function

    ''' <summary>
    ''' Description counterpart of Get_Pat_Uar_Det_Id_Aneel; both id_uar and id_tuc must match.
    ''' </summary>
    Private Shared Function Get_Pat_Uar_Det_Description(ByVal Id_Uar As Integer, ByVal Id_Tuc As Integer) As String
        Dim M_Id_Description As String = ""
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Uar_Det Is Nothing = False Then
            M_List = Table_Cnf_Pat_Uar_Det.FindAll(Function(p) p.Id_Uar = Id_Uar AndAlso
                                                               p.Id_Tuc = Id_Tuc)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Description = M_Patrimony.Uar_Description
                Next
            End If
        End If
        Return M_Id_Description
    End Function

    ''' <summary>
    ''' Description counterpart of Get_Pat_Ti_Id_Aneel, keyed only by id_ti.
    ''' </summary>
    Private Shared Function Get_Pat_Ti_Description(ByVal Id_Ti As Integer) As String
        Dim M_Id_Description As String = String.Empty
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Ti Is Nothing = False Then
            M_List = Table_Cnf_Pat_Ti.FindAll(Function(p) p.Id_Ti = Id_Ti)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Description = M_Patrimony.Ti_Description
                Next
            End If
        End If
        Return M_Id_Description
    End Function

    ''' <summary>
    ''' Description counterpart of Get_Pat_Atr_Det_Id_Aneel, using the same four keys.
    ''' </summary>
    Private Shared Function Get_Pat_Atr_Det_Description(ByVal Id_Atr As Integer, ByVal Id_Tuc As Integer, ByVal Table_Name As String, ByVal Table_Mcpse As String) As String
        Dim M_Id_Description As String = ""
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Atr_Det Is Nothing = False Then
            M_List = Table_Cnf_Pat_Atr_Det.FindAll(Function(p) p.Id_Atr = Id_Atr AndAlso
                                                               p.Id_Tuc = Id_Tuc AndAlso
                                                               p.Table_Name = Table_Name AndAlso
                                                               p.Table_Mcpse = Table_Mcpse)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Description = M_Patrimony.Atr_Description
                Next
            End If
        End If
        Return M_Id_Description
    End Function

    ''' <summary>
    ''' Looks up the row Id that Get_Cm returned. The result is "NA" for a row whose value_default
    ''' was "999", and empty for any other row or when no row has that Id.
    ''' </summary>
    Private Shared Function Get_Pat_Cm_Description(ByVal Id_Cm As Integer) As String
        Dim M_Id_Description As String = String.Empty
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Cm Is Nothing = False Then
            M_List = Table_Cnf_Pat_Cm.FindAll(Function(p) p.Id = Id_Cm)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Description = M_Patrimony.Cm_Description
                Next
            End If
        End If
        Return M_Id_Description
    End Function

    ''' <summary>
    ''' Picks one of the tb_a2 to tb_a6 values of the last tipo_bem row that matches both id_tuc and
    ''' id_aneel. Type_Attibute must be the lowercase strings "a2" to "a6"; anything else, such as
    ''' "A2", gives an empty string. For example, TUC 10, code "01" and "a3" return that row's
    ''' tb_a3.
    ''' </summary>
    Private Shared Function Get_Table_Type_Property(ByVal Id_Tuc As Integer, ByVal Id_A1 As String, ByVal Type_Attibute As String) As String
        Dim M_Type_Aneel As String = String.Empty
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Type_Property Is Nothing = False Then
            M_List = Table_Type_Property.FindAll(Function(p) p.Id_Tuc = Id_Tuc AndAlso
                                                             p.Tp_Id_Aneel = Id_A1)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    Select Case Type_Attibute
                        Case "a2"
                            M_Type_Aneel = M_Patrimony.Tp_Tb_A2
                        Case "a3"
                            M_Type_Aneel = M_Patrimony.Tp_Tb_A3
                        Case "a4"
                            M_Type_Aneel = M_Patrimony.Tp_Tb_A4
                        Case "a5"
                            M_Type_Aneel = M_Patrimony.Tp_Tb_A5
                        Case "a6"
                            M_Type_Aneel = M_Patrimony.Tp_Tb_A6
                        Case Else
                            M_Type_Aneel = ""
                    End Select
                Next
            End If
        End If
        Return M_Type_Aneel
    End Function

    ''' <summary>
    ''' Resolves the TUC for the form's current record in two steps. It finds the id column
    ''' configured for this table in cnf_pat_tuc and reads the numeric id from the matching text
    ''' box, then maps that id through Get_Tuc_Det. When a table has several config rows, only the
    ''' last row's column and default are used.
    ''' </summary>
    Private Shared Function Get_Tuc(ByRef Form_Owner As Form, ByVal Table_Name As String) As Integer
        Dim M_Id_Tuc As Integer = 0
        Dim M_Column_Name As String = String.Empty
        Dim M_Id_Default As Integer = 0
        Dim M_Control_ID As String = String.Empty
        Dim M_Id_Table_Name As Double = 0
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Tuc Is Nothing = False Then
            ' Backticks are stripped, so a quoted name such as `tbl` still matches the plain name
            ' stored in the config.
            M_List = Table_Cnf_Pat_Tuc.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", ""))
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Column_Name = M_Patrimony.Column_Name
                    M_Id_Default = M_Patrimony.Id_Default
                Next
            End If
        End If
        ' Builds the text box name from the column. For example, "id_tipo_rede" loses "id_" to
        ' become "tipo_rede", then "tipo rede", ProperCase gives "Tipo Rede", and spaces turn back
        ' into underscores, giving Clas_Objetos.CO_TextBox_Id & "_Tipo_Rede". Replace removes
        ' every "id_", not just a leading one. With no config row the column is empty and the name
        ' ends in a bare underscore.
        M_Control_ID = Clas_Objetos.CO_TextBox_Id & "_" & StrConv(M_Column_Name.Replace("id_", "").Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
        M_Id_Table_Name = Clas_Objetos.Get_Value_Field_Id(Form_Owner, M_Control_ID)
        ' The detail table_name key is the column name without "id_", such as "tipo_rede", so
        ' cnf_pat_tuc_det rows must be stored in that form.
        Return Get_Tuc_Det(M_Column_Name.Replace("id_", ""), M_Id_Table_Name, M_Id_Default)
    End Function

    ''' <summary>
    ''' Returns the id_tuc of the last detail row for this table and id. When nothing matches, or
    ''' the match has id_tuc 0, a positive Id_Default is used instead.
    ''' </summary>
    Private Shared Function Get_Tuc_Det(ByVal Table_Name As String, ByVal Id_Table_Name As Double, ByVal Id_Default As Integer) As Integer
        Dim M_Id_Tuc As Integer = 0
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Tuc_Det Is Nothing = False Then
            M_List = Table_Cnf_Pat_Tuc_Det.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                               p.Id_Table_Name = Id_Table_Name)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Tuc = M_Patrimony.Id_Tuc
                Next
            End If
        End If
        ' For example, no match with Id_Default 12 gives 12; a match with id_tuc 5 gives 5
        ' whatever the default; no match with default 0 gives 0. IIf returns Object, which is
        ' converted back to Integer on return.
        Return IIf((M_Id_Tuc = 0 AndAlso Id_Default > 0), Id_Default, M_Id_Tuc)
    End Function

    ''' <summary>
    ''' Resolves the UAR the same two-step way as Get_Tuc, but chooses config rows per TUC. It first
    ''' looks for rows for this table and Id_Tuc, then for rows for this table with id_tuc 0 if none
    ''' exist.
    ''' </summary>
    Private Shared Function Get_Uar(ByRef Form_Owner As Form, ByVal Table_Name As String, ByVal Id_Tuc As Integer) As Integer
        Dim M_Id_Uar As Integer = 0
        Dim M_Column_Name As String = String.Empty
        Dim M_Id_Default As Integer = 0
        Dim M_Control_ID As String = String.Empty
        Dim M_Id_Table_Name As Double = 0
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Uar Is Nothing = False Then
            M_List = Table_Cnf_Pat_Uar.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                           p.Id_Tuc = Id_Tuc)
            ' FindAll returns an empty list rather than Nothing, so the Count test decides the
            ' fallback. For example, Id_Tuc 7 with only an id_tuc 0 row configured uses that row.
            If M_List.Count = 0 Or M_List Is Nothing Then
                M_List = Table_Cnf_Pat_Uar.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                           p.Id_Tuc = 0)
            End If
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Column_Name = M_Patrimony.Column_Name
                    M_Id_Default = M_Patrimony.Id_Default
                Next
            End If
        End If
        M_Control_ID = Clas_Objetos.CO_TextBox_Id & "_" & StrConv(M_Column_Name.Replace("id_", "").Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
        M_Id_Table_Name = Clas_Objetos.Get_Value_Field_Id(Form_Owner, M_Control_ID)
        ' The caller's Id_Tuc, not the config row's, is forwarded for the detail match.
        Return Get_Uar_Det(M_Column_Name.Replace("id_", ""), M_Id_Table_Name, M_Id_Default, Id_Tuc)
    End Function

    ''' <summary>
    ''' Returns the last matching id_uar, or the default when there is none. A positive Id_Tuc
    ''' limits detail rows to that TUC, while 0 or less limits them to rows stored with id_tuc 0.
    ''' Unlike Get_Uar, there is no fallback from TUC-specific rows to id_tuc 0 rows here.
    ''' </summary>
    Private Shared Function Get_Uar_Det(ByVal Table_Name As String, ByVal Id_Table_Name As Double, ByVal Id_Default As Integer, ByVal Id_Tuc As Integer) As Integer
        Dim M_Id_Uar As Integer = 0
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Uar_Det Is Nothing = False Then
            If Id_Tuc > 0 Then
                M_List = Table_Cnf_Pat_Uar_Det.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                                   p.Id_Table_Name = Id_Table_Name AndAlso
                                                                   p.Id_Tuc = Id_Tuc)
            Else
                M_List = Table_Cnf_Pat_Uar_Det.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                                   p.Id_Table_Name = Id_Table_Name AndAlso
                                                                   p.Id_Tuc = 0)
            End If
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Uar = M_Patrimony.Id_Uar
                Next
            End If
        End If

        ' Same default rule as Get_Tuc_Det: the default replaces only a zero result and only when
        ' it is positive.
        Return IIf((M_Id_Uar = 0 AndAlso Id_Default > 0), Id_Default, M_Id_Uar)
    End Function

    ''' <summary>
    ''' Unlike the other resolvers, this takes the table id straight from the caller (Set_Field_Ti
    ''' parses it from the sender's text) and matches table, id and column in the single TI list. It
    ''' returns 0 when nothing matches and has no default.
    ''' </summary>
    Private Shared Function Get_Ti(ByRef Form_Owner As Form, ByVal Table_Name As String, ByVal Id_Table_Name As Double, ByVal Column_Name As String) As Integer
        Dim M_Id_Ti As Integer = 0
        Dim M_Column_Name As String = String.Empty
        Dim M_Id_Table_Name As Double = 0

        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Ti Is Nothing = False Then
            M_List = Table_Cnf_Pat_Ti.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                          p.Id_Table_Name = Id_Table_Name AndAlso
                                                          p.Column_Name = Column_Name)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Ti = M_Patrimony.Id_Ti
                Next
            End If
        End If

        Return M_Id_Ti
    End Function

    ''' <summary>
    ''' Finds the attribute column configured for this table, MCPSE table, TUC and column, reads its
    ''' textbox id, and maps it to an attribute id through the detail rows. The default value
    ''' read here is not used in the result.
    ''' </summary>
    Private Shared Function Get_Atr(ByRef Form_Owner As Form, ByVal Table_Name As String, ByVal Table_Mcpse As String, ByVal Id_Tuc As Integer, ByVal Column_Name As String) As Integer
        Dim M_Id_Atr As Integer = 0
        Dim M_Column_Name As String = String.Empty
        Dim M_Value_Default As String = String.Empty
        Dim M_Control_ID As String = String.Empty
        Dim M_Id_Table_Name As Double = 0
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Atr Is Nothing = False Then
            M_List = Table_Cnf_Pat_Atr.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                       p.Table_Mcpse = Table_Mcpse.Replace("`", "") AndAlso
                                                       p.Id_Tuc = Id_Tuc AndAlso
                                                       p.Column_Name = Column_Name)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Column_Name = M_Patrimony.Column_Name
                    M_Value_Default = M_Patrimony.Value_Default
                Next
            End If
        End If
        ' Builds the text box name with the same ProperCase rule as Get_Tuc. When no config row
        ' matched, the column is empty and the id read from that name decides the detail match.
        M_Control_ID = Clas_Objetos.CO_TextBox_Id & "_" & StrConv(M_Column_Name.Replace("id_", "").Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
        M_Id_Table_Name = Clas_Objetos.Get_Value_Field_Id(Form_Owner, M_Control_ID)
        ' Normalization runs before "id_" is stripped, and the resulting string must equal the
        ' table_name stored in cnf_pat_atr_det.
        M_Column_Name = Normalize_Table_Name_In_Column_Name(M_Column_Name)
        Return Get_Atr_Det(M_Column_Name.Replace("id_", ""), M_Id_Table_Name, Table_Mcpse, Id_Tuc)
    End Function

    ''' <summary>
    ''' Matches table, table id, MCPSE table (backticks stripped) and TUC, and returns the last
    ''' id_atr or 0. There is no default fallback as in the TUC and UAR resolvers.
    ''' </summary>
    Private Shared Function Get_Atr_Det(ByVal Table_Name As String, ByVal Id_Table_Name As Double, ByVal Table_Mcpse As String, ByVal Id_Tuc As Integer) As Integer
        Dim M_Id_Atr As Integer = 0
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Atr_Det Is Nothing = False Then
            M_List = Table_Cnf_Pat_Atr_Det.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                               p.Id_Table_Name = Id_Table_Name AndAlso
                                                               p.Table_Mcpse = Table_Mcpse.Replace("`", "") AndAlso
                                                               p.Id_Tuc = Id_Tuc)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Id_Atr = M_Patrimony.Id_Atr
                Next
            End If
        End If
        Return M_Id_Atr
    End Function

    ''' <summary>
    ''' Returns the Id of the last cnf_pat_cm row that matches table, MCPSE table, TUC and column,
    ''' or 0. The result is the config row's own Id, which Get_Pat_Cm_Description then uses as its
    ''' key; no text box value is read.
    ''' </summary>
    Private Shared Function Get_Cm(ByRef Form_Owner As Form, ByVal Table_Name As String, ByVal Table_Mcpse As String, ByVal Id_Tuc As Integer, ByVal Column_Name As String) As Integer
        Dim M_Id_Cm As Integer = 0
        Dim M_Column_Name As String = String.Empty
        Dim M_Value_Default As String = String.Empty
        Dim M_Control_ID As String = String.Empty
        Dim M_Id_Table_Name As Double = 0
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Cm Is Nothing = False Then
            M_List = Table_Cnf_Pat_Cm.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                       p.Table_Mcpse = Table_Mcpse.Replace("`", "") AndAlso
                                                       p.Id_Tuc = Id_Tuc AndAlso
                                                       p.Column_Name = Column_Name)
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    ' The Long Id is narrowed to Integer here, so an Id beyond the Integer range
                    ' would overflow.
                    M_Id_Cm = M_Patrimony.Id
                Next
            End If
        End If
        Return M_Id_Cm
    End Function

#End Region

#Region "Valids of Class 'Patrimony'"
    ''' <summary>
    ''' Returns True only when cnf_pat_tuc has a row for this table whose column equals the sender's
    ''' name after Normalize_Column_Name. Sender is late-bound, so it must expose a Name property.
    ''' When the list is missing, M_List stays Nothing and the result is False.
    ''' </summary>
    Private Shared Function Valid_Field_Tuc(ByRef Sender As Object, ByVal Table_Name As String) As Boolean
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        Dim M_Column_Name As String = Normalize_Column_Name(Sender.Name)
        If Table_Cnf_Pat_Tuc Is Nothing = False Then
            M_List = Table_Cnf_Pat_Tuc.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                           p.Column_Name = M_Column_Name)
        End If
        Return (M_List IsNot Nothing AndAlso M_List.Count > 0)
    End Function

    ''' <summary>
    ''' Same check as Valid_Field_Tuc against cnf_pat_uar. The TUC is not considered, so a column
    ''' configured for any TUC passes.
    ''' </summary>
    Private Shared Function Valid_Field_Uar(ByRef Sender As Object, ByVal Table_Name As String) As Boolean
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        Dim M_Column_Name As String = Normalize_Column_Name(Sender.Name)
        If Table_Cnf_Pat_Uar Is Nothing = False Then
            M_List = Table_Cnf_Pat_Uar.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                           p.Column_Name = M_Column_Name)
        End If
        Return (M_List IsNot Nothing AndAlso M_List.Count > 0)
    End Function

    ''' <summary>
    ''' Same check against the TI list, by table and column only.
    ''' </summary>
    Private Shared Function Valid_Field_Ti(ByRef Sender As Object, ByVal Table_Name As String) As Boolean
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        Dim M_Column_Name As String = Normalize_Column_Name(Sender.Name)
        If Table_Cnf_Pat_Ti Is Nothing = False Then
            M_List = Table_Cnf_Pat_Ti.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                                  p.Column_Name = M_Column_Name)
        End If
        Return (M_List IsNot Nothing AndAlso M_List.Count > 0)
    End Function

    ''' <summary>
    ''' Same check against cnf_pat_atr. MCPSE table and TUC are ignored here and matched later in
    ''' Get_Atr.
    ''' </summary>
    Private Shared Function Valid_Field_Atr(ByRef Sender As Object, ByVal Table_Name As String) As Boolean
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        Dim M_Column_Name As String = Normalize_Column_Name(Sender.Name)
        If Table_Cnf_Pat_Atr Is Nothing = False Then
            M_List = Table_Cnf_Pat_Atr.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                           p.Column_Name = M_Column_Name)
        End If
        Return (M_List IsNot Nothing AndAlso M_List.Count > 0)
    End Function

    ''' <summary>
    ''' Same check against cnf_pat_cm, again ignoring MCPSE table and TUC.
    ''' </summary>
    Private Shared Function Valid_Field_Cm(ByRef Sender As Object, ByVal Table_Name As String) As Boolean
        Dim M_List As List(Of Clas_Patrimony) = Nothing
        Dim M_Column_Name As String = Normalize_Column_Name(Sender.Name)
        If Table_Cnf_Pat_Cm Is Nothing = False Then
            M_List = Table_Cnf_Pat_Cm.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                           p.Column_Name = M_Column_Name)
        End If
        Return (M_List IsNot Nothing AndAlso M_List.Count > 0)
    End Function


#End Region

#Region "Set Fields of Class 'Patrimony'"

    ''' <summary>
    ''' Fills every configured field for Table_Name on the form in a fixed order: TUC, UAR, TI, then
    ''' attributes and CM. The order matters because the TUC id found first is the fallback TUC for
    ''' UAR rows and both the filter and the gate for attribute and CM rows. Moving those blocks
    ''' ahead of the TUC block would run them with M_Id_Tuc still 0.
    ''' </summary>
    Public Shared Sub Set_Field_Mcpse(ByVal Form_Owner As Form, ByVal Table_Name As String)
        Dim M_Type_Attribute As String = String.Empty
        Dim M_Table_Mcpse As String = String.Empty
        Dim M_Value_Default As String = String.Empty
        Dim M_Id_Uar As Integer = 0
        Dim M_Id_Tuc As Integer = 0

        Dim M_Column_Name As String = String.Empty
        Dim M_Control_ID As String = String.Empty

        Dim M_TextBox_Tuc As TextBox = Nothing
        Dim M_TextBox_Uar As TextBox = Nothing
        Dim M_TextBox_Ti As TextBox = Nothing
        Dim M_TextBox_Atr As TextBox = Nothing
        Dim M_TextBox_Cm As TextBox = Nothing

        Dim M_List As List(Of Clas_Patrimony) = Nothing
        If Table_Cnf_Pat_Tuc Is Nothing = False Then
            M_List = Table_Cnf_Pat_Tuc.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", ""))
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Column_Name = M_Patrimony.Column_Name
                    M_Control_ID = Clas_Objetos.CO_TextBox_Id & "_" & StrConv(M_Column_Name.Replace("id_", "").Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
                    M_TextBox_Tuc = Nothing
                    ' Controls.Find with True also searches nested containers. Every control it
                    ' returns must be a TextBox, because the loop variable is typed TextBox; when
                    ' several share the name, the last one is used.
                    For Each Controls As TextBox In Form_Owner.Controls.Find(M_Control_ID, True)
                        M_TextBox_Tuc = Controls
                    Next
                    If M_TextBox_Tuc Is Nothing = False Then
                        ' With several TUC config rows, M_Id_Tuc ends up holding the result of the
                        ' last row whose text box exists.
                        M_Id_Tuc = Set_Field_Tuc(Form_Owner, M_TextBox_Tuc, Table_Name)
                    End If
                Next
            End If
        End If

        If Table_Cnf_Pat_Uar Is Nothing = False Then
            M_List = Table_Cnf_Pat_Uar.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", ""))
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    ' M_Id_Uar holds the config row's id_tuc, not a UAR id. A row tied to TUC 4
                    ' passes 4, while a row with id_tuc 0 passes the TUC resolved above, for
                    ' example 7.
                    M_Id_Uar = M_Patrimony.Id_Tuc
                    M_Column_Name = M_Patrimony.Column_Name
                    M_Control_ID = Clas_Objetos.CO_TextBox_Id & "_" & StrConv(M_Column_Name.Replace("id_", "").Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
                    M_TextBox_Uar = Nothing
                    For Each Controls As TextBox In Form_Owner.Controls.Find(M_Control_ID, True)
                        M_TextBox_Uar = Controls
                    Next
                    If M_TextBox_Uar Is Nothing = False Then
                        Set_Field_Uar(Form_Owner, M_TextBox_Uar, Table_Name, IIf(M_Id_Uar > 0, M_Id_Uar, M_Id_Tuc))
                    End If
                Next
            End If
        End If

        If Table_Cnf_Pat_Ti Is Nothing = False Then
            M_List = Table_Cnf_Pat_Ti.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", ""))
            If M_List.Count > 0 Then
                For Each M_Patrimony As Clas_Patrimony In M_List
                    M_Column_Name = M_Patrimony.Column_Name
                    M_Control_ID = Clas_Objetos.CO_TextBox_Id & "_" & StrConv(M_Column_Name.Replace("id_", "").Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
                    ' Only the first TI row whose text box exists is applied, because the Exit For
                    ' below ends the loop at that point.
                    For Each Controls As TextBox In Form_Owner.Controls.Find(M_Control_ID, True)
                        M_TextBox_Ti = Controls
                    Next
                    If M_TextBox_Ti Is Nothing = False Then
                        Set_Field_Ti(Form_Owner, M_TextBox_Ti, Table_Name, M_Column_Name)
                        Exit For
                    End If
                Next
            End If
        End If

        ' Attributes are skipped entirely when no TUC was resolved, because their config rows are
        ' chosen by TUC.
        If M_Id_Tuc > 0 Then
            If Table_Cnf_Pat_Atr Is Nothing = False Then
                M_List = Table_Cnf_Pat_Atr.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                               p.Id_Tuc = M_Id_Tuc)
                If M_List.Count > 0 Then
                    For Each M_Patrimony As Clas_Patrimony In M_List
                        M_Table_Mcpse = M_Patrimony.Table_Mcpse
                        M_Type_Attribute = M_Patrimony.Type_Attribute
                        M_Column_Name = M_Patrimony.Column_Name
                        M_Control_ID = Clas_Objetos.CO_TextBox_Id & "_" & StrConv(M_Column_Name.Replace("id_", "").Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
                        M_TextBox_Atr = Nothing
                        For Each Controls As TextBox In Form_Owner.Controls.Find(M_Control_ID, True)
                            M_TextBox_Atr = Controls
                        Next
                        If M_TextBox_Atr Is Nothing = False Then
                            ' Each attribute row writes its own Txt_<Type> pair, so rows sharing a
                            ' type_attribute overwrite each other and the last one wins.
                            Set_Field_Atr(Form_Owner, M_TextBox_Atr, Table_Name, M_Table_Mcpse, M_Type_Attribute, M_Id_Tuc, M_Column_Name)
                        End If
                    Next
                End If
            End If
        End If

        ' CM rows are also chosen by the resolved TUC, and each row's value_default is passed on
        ' as the code to write.
        If M_Id_Tuc > 0 Then
            If Table_Cnf_Pat_Cm Is Nothing = False Then
                M_List = Table_Cnf_Pat_Cm.FindAll(Function(p) p.Table_Name = Table_Name.Replace("`", "") AndAlso
                                                               p.Id_Tuc = M_Id_Tuc)
                If M_List.Count > 0 Then
                    For Each M_Patrimony As Clas_Patrimony In M_List
                        M_Table_Mcpse = M_Patrimony.Table_Mcpse
                        M_Type_Attribute = M_Patrimony.Type_Attribute
                        M_Column_Name = M_Patrimony.Column_Name
                        M_Value_Default = M_Patrimony.Value_Default
                        M_Control_ID = Clas_Objetos.CO_TextBox_Id & "_" & StrConv(M_Column_Name.Replace("id_", "").Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
                        M_TextBox_Cm = Nothing
                        For Each Controls As TextBox In Form_Owner.Controls.Find(M_Control_ID, True)
                            M_TextBox_Cm = Controls
                        Next
                        If M_TextBox_Cm Is Nothing = False Then
                            Set_Field_Cm(Form_Owner, M_TextBox_Cm, Table_Name, M_Table_Mcpse, M_Type_Attribute, M_Id_Tuc, M_Column_Name, M_Value_Default)
                        End If
                    Next
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Resolves the TUC for the sender's table and writes its three-digit code and description. It
    ''' returns the TUC id, or 0 when the sender is not a configured TUC column. The column list
    ''' from Get_Columns_Name_In_Column_Name decides what is written: phase and neutral columns
    ''' follow the connection phase type, and any other column fills the general Txt_Tuc pair.
    ''' </summary>
    Public Shared Function Set_Field_Tuc(ByRef Form_Owner As Form, ByRef Sender As Object, ByVal Table_Name As String) As Integer
        Dim M_Id_Tuc As Integer = 0
        Dim M_Id_Aneel As String = String.Empty
        Dim M_Id_Description As String = String.Empty
        ' The column list is fetched before validation, so its query runs even when the sender
        ' turns out not to be a TUC field.
        Dim M_Colunms_Table() As String = Get_Columns_Name_In_Column_Name(Table_Name, "tuc", False, Clas_Main.Integracao.BD_Falcon)
        Dim M_Value_Txt As String = String.Empty
        If Valid_Field_Tuc(Sender, Table_Name) = True Then
            M_Id_Tuc = Get_Tuc(Form_Owner, Table_Name)
            M_Id_Aneel = Get_Pat_Tuc_Det_Id_Aneel(M_Id_Tuc)
            M_Id_Description = Get_Pat_Tuc_Det_Description(M_Id_Tuc)
            For I As Integer = M_Colunms_Table.GetLowerBound(0) To M_Colunms_Table.GetUpperBound(0)
                ' "_fase" is tested before "_neutro", so a name containing both is handled as
                ' phase. Names containing "ds_tuc" are description columns and write nothing
                ' themselves.
                If M_Colunms_Table(I).Contains("_fase") Then
                    If M_Colunms_Table(I).Contains("ds_tuc") = False Then
                        ' The phase type text decides the phase fields. With "ABCN", removing N
                        ' leaves "ABC", so the code is written; with "N" alone nothing remains, so
                        ' the fields get "000" and an empty description.
                        M_Value_Txt = Clas_Objetos.Get_Value_Field(Form_Owner, "Txt_Sg_Tipo_Fase_Conexao")
                        If M_Value_Txt IsNot Nothing AndAlso M_Value_Txt.Trim.Length > 0 Then
                            If M_Value_Txt.ToUpper.Replace("N", "").Trim.Length > 0 Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Tuc_Fase", M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tuc_Fase", M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Tuc_Fase", "000")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tuc_Fase", "")
                            End If
                        Else
                            ' With no phase type, a positive numeric material id in
                            ' Txt_Id_Material_Almox_Fase still writes the code; otherwise the
                            ' phase fields are left unchanged.
                            M_Value_Txt = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Fase")
                            ' Non-numeric text counts as 0, and CLng rounds a fractional value, so
                            ' "0.4" becomes 0 and writes nothing.
                            If CLng(IIf(IsNumeric(M_Value_Txt), M_Value_Txt, 0)) > 0 Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Tuc_Fase", M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tuc_Fase", M_Id_Description)
                            End If
                        End If
                    End If
                ElseIf M_Colunms_Table(I).Contains("_neutro") Then
                    If M_Colunms_Table(I).Contains("ds_tuc") = False Then
                        M_Value_Txt = Clas_Objetos.Get_Value_Field(Form_Owner, "Txt_Sg_Tipo_Fase_Conexao")
                        If M_Value_Txt IsNot Nothing AndAlso M_Value_Txt.Trim.Length > 0 Then
                            ' Neutral fields follow the opposite rule. They are written only when
                            ' the phase type contains N, such as "ABN"; otherwise they get "000"
                            ' and an empty description.
                            If M_Value_Txt.ToUpper.Contains("N") Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Tuc_Neutro", M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tuc_Neutro", M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Tuc_Neutro", "000")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tuc_Neutro", "")
                            End If
                        Else
                            ' Same material fallback as the phase branch, using the neutral
                            ' material field.
                            M_Value_Txt = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Neutro")
                            If CLng(IIf(IsNumeric(M_Value_Txt), M_Value_Txt, 0)) > 0 Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Tuc_Neutro", M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tuc_Neutro", M_Id_Description)
                            End If
                        End If
                    End If
                Else
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Tuc", M_Id_Aneel)
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Tuc", M_Id_Description)
                    I = M_Colunms_Table.GetUpperBound(0)
                End If
            Next

        End If
        Return M_Id_Tuc
    End Function

    ''' <summary>
    ''' Resolves the UAR for the given TUC and writes its code and description to Txt_Uar and
    ''' Txt_Ds_Uar. The code is written unpadded and is empty when no detail row matches. Nothing is
    ''' written when the sender is not a configured UAR column.
    ''' </summary>
    Public Shared Sub Set_Field_Uar(ByRef Form_Owner As Form, ByRef Sender As Object, ByVal Table_Name As String, ByVal Id_Tuc As Integer)
        Dim M_Id_Uar As Integer = 0
        Dim M_Id_Aneel As String = String.Empty
        Dim M_Id_Description As String = String.Empty
        Dim M_Value_Txt As String = String.Empty
        If Valid_Field_Uar(Sender, Table_Name) = True Then
            M_Id_Uar = Get_Uar(Form_Owner, Table_Name, Id_Tuc)
            M_Id_Aneel = Get_Pat_Uar_Det_Id_Aneel(M_Id_Uar, Id_Tuc)
            M_Id_Description = Get_Pat_Uar_Det_Description(M_Id_Uar, Id_Tuc)
            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Uar", M_Id_Aneel)
            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Uar", M_Id_Description)
        End If
    End Sub

    Public Shared Sub Set_Field_Ti(ByRef Form_Owner As Form, ByRef Sender As Object, ByVal Table_Name As String, ByVal Column_Name As String)
        Dim M_Id_TI As Integer = 0
        Dim M_Id_Aneel As String = String.Empty
        Dim M_Id_Description As String = String.Empty
        Dim M_Value_Txt As String = String.Empty
        If Valid_Field_Ti(Sender, Table_Name) = True Then
            ' The sender's own text is the table id: "42" gives 42, while empty or non-numeric
            ' text gives 0, which then matches only TI rows stored with id_table_name 0.
            M_Id_TI = Get_Ti(Form_Owner, Table_Name, Convert.ToDouble(IIf(IsNumeric(Sender.Text), Sender.Text, 0)), Column_Name)
            M_Id_Aneel = Get_Pat_Ti_Id_Aneel(M_Id_TI)
            M_Id_Description = Get_Pat_Ti_Description(M_Id_TI)
            ' The TI code is padded to two digits by Get_Pat_Ti_Id_Aneel, so an unmatched id
            ' writes "00" and an empty description.
            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ti", M_Id_Aneel)
            Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_Ti", M_Id_Description)
        End If
    End Sub

    ''' <summary>
    ''' Resolves an attribute id and writes its code and description into fields named after
    ''' Type_Attribute. It follows the same phase and neutral rules as Set_Field_Tuc, but uses "00"
    ''' as the empty code and "ds_a" to mark description columns. Returns the attribute id, or 0
    ''' when the sender is not a configured attribute column.
    ''' </summary>
    Public Shared Function Set_Field_Atr(ByRef Form_Owner As Form, ByRef Sender As Object, ByVal Table_Name As String, ByVal Table_Mcpse As String,
                                         ByVal Type_Attribute As String, ByVal Id_Tuc As Integer, ByVal Column_Name As String) As Integer
        Dim M_Id_Atr As Integer = 0
        Dim M_Id_Aneel As String = String.Empty
        Dim M_Id_Description As String = String.Empty
        Dim M_Colunms_Table() As String = Get_Columns_Name_In_Column_Name(Table_Name, Type_Attribute, False, Clas_Main.Integracao.BD_Falcon)
        ' Field names come from the type: "a2" gives "A2", so writes go to Txt_A2 and Txt_Ds_A2,
        ' and "cod_fase" would give "Cod_Fase".
        Dim M_Type_Normalized As String = StrConv(Type_Attribute.Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
        Dim M_Value_Txt As String = String.Empty
        ' The normalized column is the table_name key for the code and description lookups, while
        ' Get_Atr receives the raw Column_Name.
        Dim M_Column_Name As String = Normalize_Table_Name_In_Column_Name(Column_Name)
        If Valid_Field_Atr(Sender, Table_Name) = True Then
            M_Id_Atr = Get_Atr(Form_Owner, Table_Name, Table_Mcpse, Id_Tuc, Column_Name)
            M_Id_Aneel = Get_Pat_Atr_Det_Id_Aneel(M_Id_Atr, Id_Tuc, M_Column_Name, Table_Mcpse)
            M_Id_Description = Get_Pat_Atr_Det_Description(M_Id_Atr, Id_Tuc, M_Column_Name, Table_Mcpse)
            For I As Integer = M_Colunms_Table.GetLowerBound(0) To M_Colunms_Table.GetUpperBound(0)
                If M_Colunms_Table(I).Contains("_fase") Then
                    If M_Colunms_Table(I).Contains("ds_a") = False Then
                        M_Value_Txt = Clas_Objetos.Get_Value_Field(Form_Owner, "Txt_Sg_Tipo_Fase_Conexao")
                        If M_Value_Txt IsNot Nothing AndAlso M_Value_Txt.Trim.Length > 0 Then
                            If M_Value_Txt.ToUpper.Replace("N", "").Trim.Length > 0 Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, "00")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, "")
                            End If
                        Else
                            ' Unlike Set_Field_Tuc, a missing or non-positive material id here
                            ' resets the fields to "00" and an empty description instead of
                            ' leaving them.
                            M_Value_Txt = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Fase")
                            If CLng(IIf(IsNumeric(M_Value_Txt), M_Value_Txt, 0)) > 0 AndAlso M_Value_Txt IsNot Nothing Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, "00")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, "")
                            End If
                        End If
                    End If
                ElseIf M_Colunms_Table(I).Contains("_neutro") Then
                    If M_Colunms_Table(I).Contains("ds_a") = False Then
                        M_Value_Txt = Clas_Objetos.Get_Value_Field(Form_Owner, "Txt_Sg_Tipo_Fase_Conexao")
                        If M_Value_Txt IsNot Nothing AndAlso M_Value_Txt.Trim.Length > 0 Then
                            If M_Value_Txt.ToUpper.Contains("N") Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, "00")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, "")
                            End If
                        Else
                            ' Neutral counterpart of the phase material check, with the same reset
                            ' to "00" when the id is not positive.
                            M_Value_Txt = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Neutro")
                            If CLng(IIf(IsNumeric(M_Value_Txt), M_Value_Txt, 0)) > 0 AndAlso M_Value_Txt IsNot Nothing Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, "00")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, "")
                            End If
                        End If
                    End If
                Else
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                    ' Same early exit as in Set_Field_Tuc: the first general column ends the loop.
                    I = M_Colunms_Table.GetUpperBound(0)
                End If
            Next
        End If

        Return M_Id_Atr
    End Function

    ''' <summary>
    ''' Writes the configured default value as the code, not a looked-up code, together with the CM
    ''' description, using the same phase and neutral rules as Set_Field_Atr. For example,
    ''' value_default "999" writes "999" and "NA", while value_default "2" writes "2" and an empty
    ''' description.
    ''' </summary>
    Public Shared Function Set_Field_Cm(ByRef Form_Owner As Form, ByRef Sender As Object, ByVal Table_Name As String, ByVal Table_Mcpse As String,
                                        ByVal Type_Attribute As String, ByVal Id_Tuc As Integer, ByVal Column_Name As String, ByVal Value_Default As String) As Integer
        Dim M_Id_Cm As Integer = 0
        Dim M_Id_Aneel As String = Value_Default
        Dim M_Id_Description As String = String.Empty
        Dim M_Colunms_Table() As String = Get_Columns_Name_In_Column_Name(Table_Name, Type_Attribute, False, Clas_Main.Integracao.BD_Falcon)
        Dim M_Type_Normalized As String = StrConv(Type_Attribute.Replace("_", " "), VbStrConv.ProperCase).Replace(" ", "_")
        Dim M_Value_Txt As String = String.Empty
        Dim M_Column_Name As String = Normalize_Table_Name_In_Column_Name(Column_Name)
        If Valid_Field_Cm(Sender, Table_Name) = True Then
            ' Get_Cm returns the config row's Id, and that Id is the key for the description.
            M_Id_Cm = Get_Cm(Form_Owner, Table_Name, Table_Mcpse, Id_Tuc, Column_Name)
            M_Id_Description = Get_Pat_Cm_Description(M_Id_Cm)
            For I As Integer = M_Colunms_Table.GetLowerBound(0) To M_Colunms_Table.GetUpperBound(0)
                If M_Colunms_Table(I).Contains("_fase") Then
                    If M_Colunms_Table(I).Contains("ds_a") = False Then
                        M_Value_Txt = Clas_Objetos.Get_Value_Field(Form_Owner, "Txt_Sg_Tipo_Fase_Conexao")
                        If M_Value_Txt IsNot Nothing AndAlso M_Value_Txt.Trim.Length > 0 Then
                            ' Same phase test as the other setters: a phase type of only N resets
                            ' the CM fields to "00" and an empty description instead of writing
                            ' the default.
                            If M_Value_Txt.ToUpper.Replace("N", "").Trim.Length > 0 Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, "00")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, "")
                            End If
                        Else
                            M_Value_Txt = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Fase")
                            If CLng(IIf(IsNumeric(M_Value_Txt), M_Value_Txt, 0)) > 0 AndAlso M_Value_Txt IsNot Nothing Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, "00")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, "")
                            End If
                        End If
                    End If
                ElseIf M_Colunms_Table(I).Contains("_neutro") Then
                    If M_Colunms_Table(I).Contains("ds_a") = False Then
                        M_Value_Txt = Clas_Objetos.Get_Value_Field(Form_Owner, "Txt_Sg_Tipo_Fase_Conexao")
                        If M_Value_Txt IsNot Nothing AndAlso M_Value_Txt.Trim.Length > 0 Then
                            ' The neutral branch writes the default only when the phase type
                            ' contains N, for example "BN"; otherwise it writes "00".
                            If M_Value_Txt.ToUpper.Contains("N") Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, "00")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, "")
                            End If
                        Else
                            M_Value_Txt = Clas_Objetos.Get_Value_Field_Id(Form_Owner, "Txt_Id_Material_Almox_Neutro")
                            If CLng(IIf(IsNumeric(M_Value_Txt), M_Value_Txt, 0)) > 0 AndAlso M_Value_Txt IsNot Nothing Then
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                            Else
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, "00")
                                Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, "")
                            End If
                        End If
                    End If
                Else
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_" & M_Type_Normalized, M_Id_Aneel)
                    Clas_Objetos.Set_Value_Field_Value_String(Form_Owner, "Txt_Ds_" & M_Type_Normalized, M_Id_Description)
                    ' Same early exit: the first column that is neither phase nor neutral ends the
                    ' loop.
                    I = M_Colunms_Table.GetUpperBound(0)
                End If
            Next
        End If

        Return M_Id_Cm
    End Function

    Public Shared Sub Set_Mcpse(ByVal Table_Namse As String)
        Dim M_Query As String = String.Empty
        Dim M_Recordset As ADODB.Recordset = New ADODB.Recordset
        Dim M_Patrimonys As List(Of Clas_Patrimony) = Nothing

        Try
            If Table_Cnf_Pat_Tuc Is Nothing = False Then

            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
