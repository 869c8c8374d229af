' Represents one row of a database view as an in-memory record with a read/write property per
' column, plus shared helpers that change one property of a record held in a list and a loader
' that reads the row for a given id. Load_Call_Extension runs a SELECT through Query_Consult into
' an ADODB Recordset, maps each column to a constructor argument with nulls turned into 0, an
' empty string or a default date, and returns a list holding that record. The Upd_* helpers then
' find a record in such a list by Id and overwrite one property, changing only the objects in
' memory and issuing no database statement.
Imports ADODB
Imports Falcon_Sup
Imports Falcon_Sup.Clas_MySQL
Imports TatukGIS.NDK
Imports System.ComponentModel
Imports System.Windows.Forms
Imports GemBox.Spreadsheet
Imports System.Data.OleDb
''' <summary>
''' Instances are reference objects, so a record changed through an Upd_* helper is changed for
''' every list or variable that holds the same instance.
''' </summary>
Public Class Clas_Call_Extension

    ''' <summary>
    ''' Takes every property value in a fixed positional order that Load_Call_Extension relies on.
    ''' Many neighbouring parameters share a type (Double or String), so reordering them still
    ''' compiles but silently swaps values; any change here must be mirrored in the loader's
    ''' argument list. No value is checked: a Nothing string or a negative count is stored as given.
    ''' </summary>
    Public Sub New(p_Id As Double, p_Acronym As String, p_Description As String, p_Id_Situation As Double, p_Sg_Situation As String, p_Ds_Situation As String, p_Dt_Installed As DateTime, p_Dt_Retired As DateTime, p_Vl_Length As Double, p_Vl_Total_Length As Double, p_Vl_Total_Kg_Phase As Double, p_Vl_Total_Kg_Neutral As Double, p_Qt_Wires As Integer, p_Qt_Phases As Integer, p_Id_Segment_Conductor As Double, p_Sg_Segment_Conductor As String, p_Ds_Segment_Conductor As String, p_Id_Region As Double, p_Sg_Region As String, p_Ds_Region As String, p_Id_Material_Warehouse_Phase As Double, p_Ds_Material_Warehouse_Phase As String, p_Id_Material_Warehouse_Neutral As Double, p_Ds_Material_Warehouse_Neutral As String)

        Id = p_Id
        Acronym = p_Acronym
        Description = p_Description
        Id_Situation = p_Id_Situation
        Sg_Situation = p_Sg_Situation
        Ds_Situation = p_Ds_Situation
        Dt_Installed = p_Dt_Installed
        Dt_Retired = p_Dt_Retired
        Vl_Length = p_Vl_Length
        Vl_Total_Length = p_Vl_Total_Length
        Vl_Total_Kg_Phase = p_Vl_Total_Kg_Phase
        Vl_Total_Kg_Neutral = p_Vl_Total_Kg_Neutral
        Qt_Wires = p_Qt_Wires
        Qt_Phases = p_Qt_Phases
        Id_Segment_Conductor = p_Id_Segment_Conductor
        Sg_Segment_Conductor = p_Sg_Segment_Conductor
        Ds_Segment_Conductor = p_Ds_Segment_Conductor
        Id_Region = p_Id_Region
        Sg_Region = p_Sg_Region
        Ds_Region = p_Ds_Region
        Id_Material_Warehouse_Phase = p_Id_Material_Warehouse_Phase
        Ds_Material_Warehouse_Phase = p_Ds_Material_Warehouse_Phase
        Id_Material_Warehouse_Neutral = p_Id_Material_Warehouse_Neutral
        Ds_Material_Warehouse_Neutral = p_Ds_Material_Warehouse_Neutral
    End Sub

    ''' <summary>
    ''' Each backing field starts at 0, String.Empty or Date.MinValue, but the only constructor
    ''' assigns every property, so these initial values never survive construction.
    ''' </summary>
    Private _id As Double = 0
    Public Property Id() As Double
        Get
            Return _id
        End Get
        Set(ByVal value As Double)
            _id = value
        End Set
    End Property

    Private _acronym As String = String.Empty
    Public Property Acronym() As String
        Get
            Return _acronym
        End Get
        Set(ByVal value As String)
            _acronym = value
        End Set
    End Property

    Private _description As String = String.Empty
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property

    Private _id_situation As Double = 0
    Public Property Id_Situation() As Double
        Get
            Return _id_situation
        End Get
        Set(ByVal value As Double)
            _id_situation = value
        End Set
    End Property

    Private _sg_situation As String = String.Empty
    Public Property Sg_Situation() As String
        Get
            Return _sg_situation
        End Get
        Set(ByVal value As String)
            _sg_situation = value
        End Set
    End Property

    Private _ds_situation As String = String.Empty
    Public Property Ds_Situation() As String
        Get
            Return _ds_situation
        End Get
        Set(ByVal value As String)
            _ds_situation = value
        End Set
    End Property

    ''' <summary>
    ''' Date.MinValue doubles as the empty date: when dt_instalacao is null the loader passes
    ''' Nothing, which converts to the default Date, equal to Date.MinValue, so a stored MinValue
    ''' cannot be told apart from a null column.
    ''' </summary>
    Private _dt_installed As Date = Date.MinValue
    Public Property Dt_Installed() As Date
        Get
            Return _dt_installed
        End Get
        Set(ByVal value As Date)
            _dt_installed = value
        End Set
    End Property

    ''' <summary>
    ''' Same rule as Dt_Installed: a null dt_retirado column arrives here as Date.MinValue, so
    ''' comparing against MinValue separates a loaded null from a real date, except for a real
    ''' MinValue.
    ''' </summary>
    Private _dt_retired As Date = Date.MinValue
    Public Property Dt_Retired() As Date
        Get
            Return _dt_retired
        End Get
        Set(ByVal value As Date)
            _dt_retired = value
        End Set
    End Property

    Private _id_region As Double = 0
    Public Property Id_Region() As Double
        Get
            Return _id_region
        End Get
        Set(ByVal value As Double)
            _id_region = value
        End Set
    End Property

    Private _sg_region As String = String.Empty
    Public Property Sg_Region() As String
        Get
            Return _sg_region
        End Get
        Set(ByVal value As String)
            _sg_region = value
        End Set
    End Property

    Private _ds_region As String = String.Empty
    Public Property Ds_Region() As String
        Get
            Return _ds_region
        End Get
        Set(ByVal value As String)
            _ds_region = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from vl_comprimento by the loader, while Vl_Total_Length comes from the separate
    ''' vl_total_comprimento column; the class does not compute one from the other.
    ''' </summary>
    Private _vl_length As Double = 0
    Public Property Vl_Length() As Double
        Get
            Return _vl_length
        End Get
        Set(ByVal value As Double)
            _vl_length = value
        End Set
    End Property

    Private _vl_total_length As Double = 0
    Public Property Vl_Total_Length() As Double
        Get
            Return _vl_total_length
        End Get
        Set(ByVal value As Double)
            _vl_total_length = value
        End Set
    End Property

    ''' <summary>
    ''' Vl_Total_Kg_Phase and Vl_Total_Kg_Neutral are read from vl_total_kg_fase and
    ''' vl_total_kg_neutro and stored as given; nothing here derives them from lengths or counts.
    ''' </summary>
    Private _vl_total_kg_phase As Double = 0
    Public Property Vl_Total_Kg_Phase() As Double
        Get
            Return _vl_total_kg_phase
        End Get
        Set(ByVal value As Double)
            _vl_total_kg_phase = value
        End Set
    End Property

    Private _vl_total_kg_neutral As Double = 0
    Public Property Vl_Total_Kg_Neutral() As Double
        Get
            Return _vl_total_kg_neutral
        End Get
        Set(ByVal value As Double)
            _vl_total_kg_neutral = value
        End Set
    End Property

    ''' <summary>
    ''' Integer counts from qt_fios and qt_fases; the loader's Object value is converted to Integer
    ''' implicitly, so a non-integral database value is rounded to the nearest integer (halves to
    ''' even) and one outside Integer range throws, which the loader catches and turns into a
    ''' Nothing result.
    ''' </summary>
    Private _qt_wires As Integer = 0
    Public Property Qt_Wires() As Integer
        Get
            Return _qt_wires
        End Get
        Set(ByVal value As Integer)
            _qt_wires = value
        End Set
    End Property

    Private _qt_phases As Integer = 0
    Public Property Qt_Phases() As Integer
        Get
            Return _qt_phases
        End Get
        Set(ByVal value As Integer)
            _qt_phases = value
        End Set
    End Property

    ''' <summary>
    ''' The segment conductor, region and situation groups each keep an Id alongside text values
    ''' from the same view row; these are independent copies, so changing Id_Segment_Conductor
    ''' through Upd_Id_Segment_Conductor leaves Sg_Segment_Conductor and Ds_Segment_Conductor as
    ''' they were.
    ''' </summary>
    Private _id_segment_conductor As Double = 0
    Public Property Id_Segment_Conductor() As Double
        Get
            Return _id_segment_conductor
        End Get
        Set(ByVal value As Double)
            _id_segment_conductor = value
        End Set
    End Property

    Private _sg_segment_conductor As String = String.Empty
    Public Property Sg_Segment_Conductor() As String
        Get
            Return _sg_segment_conductor
        End Get
        Set(ByVal value As String)
            _sg_segment_conductor = value
        End Set
    End Property

    Private _ds_segment_conductor As String = String.Empty
    Public Property Ds_Segment_Conductor() As String
        Get
            Return _ds_segment_conductor
        End Get
        Set(ByVal value As String)
            _ds_segment_conductor = value
        End Set
    End Property

    ''' <summary>
    ''' Phase and neutral material each have an Id and a Ds value but no Sg value, unlike the
    ''' situation, segment and region groups.
    ''' </summary>
    Private _id_material_warehouse_phase As Double = 0
    Public Property Id_Material_Warehouse_Phase() As Double
        Get
            Return _id_material_warehouse_phase
        End Get
        Set(ByVal value As Double)
            _id_material_warehouse_phase = value
        End Set
    End Property

    Private _ds_material_warehouse_phase As String = String.Empty
    Public Property Ds_Material_Warehouse_Phase() As String
        Get
            Return _ds_material_warehouse_phase
        End Get
        Set(ByVal value As String)
            _ds_material_warehouse_phase = value
        End Set
    End Property

    Private _id_material_warehouse_neutral As Double = 0
    Public Property Id_Material_Warehouse_Neutral() As Double
        Get
            Return _id_material_warehouse_neutral
        End Get
        Set(ByVal value As Double)
            _id_material_warehouse_neutral = value
        End Set
    End Property

    Private _ds_material_warehouse_neutral As String = String.Empty
    Public Property Ds_Material_Warehouse_Neutral() As String
        Get
            Return _ds_material_warehouse_neutral
        End Get
        Set(ByVal value As String)
            _ds_material_warehouse_neutral = value
        End Set
    End Property

    ''' <summary>
    ''' Finds the first record whose Id equals the given Id and replaces its Acronym; every Upd_*
    ''' helper below follows this same pattern for its own property. A Nothing list or an absent Id
    ''' makes the call a silent no-op, and with duplicate Ids only the earliest match changes: for
    ''' Ids 3, 7, 7, Upd_Acronym(list, 7, "X") updates index 1 and leaves index 2 alone. The list is
    ''' passed ByRef but only its elements are modified, never the list variable.
    ''' </summary>
    Public Shared Sub Upd_Acronym(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        ' Guards against a list that was never loaded, such as the Nothing that
        ' Load_Call_Extension returns on no match or error.
        If Not Cls_Call_Extension Is Nothing Then
            ' Matching uses exact Double equality, so 7 matches 7.0 but not 7.0000001.
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            ' FindIndex returns -1 when nothing matches, so this test skips the update rather than
            ' indexing out of range.
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Acronym = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same lookup as Upd_Acronym; the new Description is stored as given, including Nothing or an
    ''' empty string.
    ''' </summary>
    Public Shared Sub Upd_Description(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Description = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Changes only the situation Id; Sg_Situation and Ds_Situation keep their old values unless
    ''' their own helpers are called too.
    ''' </summary>
    Public Shared Sub Upd_Id_Situation(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Double)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Id_Situation = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Sg_Situation(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Sg_Situation = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Ds_Situation(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Ds_Situation = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passing Date.MinValue here makes the record look, to code that tests for MinValue, like one
    ''' loaded with a null installation date.
    ''' </summary>
    Public Shared Sub Upd_Dt_Installed(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Date)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Dt_Installed = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores any Date as given, including one earlier than Dt_Installed; no ordering between the
    ''' two dates is enforced.
    ''' </summary>
    Public Shared Sub Upd_Dt_Retired(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Date)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Dt_Retired = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Updates Id_Region alone; Sg_Region and Ds_Region are separate fields with their own helpers.
    ''' </summary>
    Public Shared Sub Upd_Id_Region(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Double)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Id_Region = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Sg_Region(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Sg_Region = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Ds_Region(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Ds_Region = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Vl_Length and Vl_Total_Length are updated independently; setting one leaves the other
    ''' unchanged.
    ''' </summary>
    Public Shared Sub Upd_Vl_Length(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Double)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Vl_Length = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Vl_Total_Length(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Double)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Vl_Total_Length = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Accepts any Double, including a negative value; no range is checked before it is stored.
    ''' </summary>
    Public Shared Sub Upd_Vl_Total_Kg_Phase(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Double)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Vl_Total_Kg_Phase = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Vl_Total_Kg_Neutral(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Double)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Vl_Total_Kg_Neutral = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Qt_Wires and Qt_Phases are independent Integers; nothing ties the number of wires to the
    ''' number of phases when either is changed.
    ''' </summary>
    Public Shared Sub Upd_Qt_Wires(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Integer)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Qt_Wires = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Qt_Phases(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Integer)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Qt_Phases = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Id_Segment_Conductor(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Double)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Id_Segment_Conductor = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Sg_Segment_Conductor(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Sg_Segment_Conductor = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Ds_Segment_Conductor(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Ds_Segment_Conductor = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Phase and neutral material have separate helpers, so updating the phase material Id leaves
    ''' both neutral material values and Ds_Material_Warehouse_Phase untouched.
    ''' </summary>
    Public Shared Sub Upd_Id_Material_Warehouse_Phase(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Double)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Id_Material_Warehouse_Phase = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Ds_Material_Warehouse_Phase(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Ds_Material_Warehouse_Phase = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Id_Material_Warehouse_Neutral(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As Double)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Id_Material_Warehouse_Neutral = Value
            End If
        End If

    End Sub

    Public Shared Sub Upd_Ds_Material_Warehouse_Neutral(ByRef Cls_Call_Extension As List(Of Clas_Call_Extension), Id As Double, Value As String)

        Dim v_idx As Integer = 0

        If Not Cls_Call_Extension Is Nothing Then
            v_idx = Cls_Call_Extension.FindIndex(Function(p) p.Id = Id)
            If Not v_idx < 0 Then
                Cls_Call_Extension(v_idx).Ds_Material_Warehouse_Neutral = Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads the view row whose id column equals Id and returns a new list containing one record
    ''' for it. Returns Nothing when Query_Consult returns False, when the recordset is not open,
    ''' when it reports no rows, or when any exception is raised while querying or converting column
    ''' values, so callers must check for Nothing before indexing the result; the Upd_* helpers
    ''' themselves tolerate Nothing.
    ''' </summary>
    Public Shared Function Load_Call_Extension(ByVal Id As Double) As List(Of Clas_Call_Extension)

        Dim v_Query As String = String.Empty
        Dim v_rst As New Recordset
        ' Stays Nothing unless a row is found, which is what makes every non-row path return
        ' Nothing.
        Dim v_Cls_Call_Extension As List(Of Clas_Call_Extension) = Nothing

        Try

            ' The schema and view names come from Clas_Main.Integracao.BD_Falcon and
            ' Clas_Objetos.CO_View_Ramal_Ligacao with any backtick removed before being wrapped in
            ' backticks, so neither name can contain the character that ends a quoted identifier.
            ' The Double Id is appended as text, e.g. Id 57 ends the statement with WHERE `id` =
            ' 57.
            v_Query = "SELECT * FROM `" & Clas_Main.Integracao.BD_Falcon.Replace("`", "") & "`.`" & Clas_Objetos.CO_View_Ramal_Ligacao.Replace("`", "") & "` WHERE `id` = " & Id
            ' The recordset is read only after Query_Consult returns True; False skips straight to
            ' returning Nothing.
            If Query_Consult(v_Query, v_rst, True, True) Then
                With v_rst
                    ' Checking the ADO state avoids reading or closing a recordset that was never
                    ' opened.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        ' ADO reports RecordCount as -1 when the cursor cannot count rows, so such
                        ' a result is treated like an empty one and yields Nothing.
                        If .RecordCount > 0 Then
                            v_Cls_Call_Extension = New List(Of Clas_Call_Extension)
                            ' Builds one record from the current row, the first after opening, so
                            ' the list never holds more than one item even if several rows share
                            ' this id. Each column goes through IIf: null numbers become 0, null
                            ' text becomes an empty string, and null dates become Nothing, which
                            ' converts to Date.MinValue. IIf evaluates both branches, which only
                            ' reads the same field twice here. Non-null values are converted
                            ' implicitly to the parameter types, and a failed conversion lands in
                            ' the Catch.
                            v_Cls_Call_Extension.Add(New Clas_Call_Extension(IIf(IsDBNull(.Fields("id").Value), 0, .Fields("id").Value), IIf(IsDBNull(.Fields("sigla").Value), "", .Fields("sigla").Value), IIf(IsDBNull(.Fields("descricao").Value), "", .Fields("descricao").Value), IIf(IsDBNull(.Fields("id_situacao_ramal_ligacao").Value), 0, .Fields("id_situacao_ramal_ligacao").Value), IIf(IsDBNull(.Fields("sg_situacao_ramal_ligacao").Value), "", .Fields("sg_situacao_ramal_ligacao").Value), IIf(IsDBNull(.Fields("ds_situacao_ramal_ligacao").Value), "", .Fields("ds_situacao_ramal_ligacao").Value), IIf(IsDBNull(.Fields("dt_instalacao").Value), Nothing, .Fields("dt_instalacao").Value), IIf(IsDBNull(.Fields("dt_retirado").Value), Nothing, .Fields("dt_retirado").Value), IIf(IsDBNull(.Fields("vl_comprimento").Value), 0, .Fields("vl_comprimento").Value), IIf(IsDBNull(.Fields("vl_total_comprimento").Value), 0, .Fields("vl_total_comprimento").Value), IIf(IsDBNull(.Fields("vl_total_kg_fase").Value), 0, .Fields("vl_total_kg_fase").Value), IIf(IsDBNull(.Fields("vl_total_kg_neutro").Value), 0, .Fields("vl_total_kg_neutro").Value), IIf(IsDBNull(.Fields("qt_fios").Value), 0, .Fields("qt_fios").Value), IIf(IsDBNull(.Fields("qt_fases").Value), 0, .Fields("qt_fases").Value), IIf(IsDBNull(.Fields("id_segmento_condutor").Value), 0, .Fields("id_segmento_condutor").Value), IIf(IsDBNull(.Fields("sg_segmento_condutor").Value), "", .Fields("sg_segmento_condutor").Value), IIf(IsDBNull(.Fields("ds_segmento_condutor").Value), "", .Fields("ds_segmento_condutor").Value), IIf(IsDBNull(.Fields("id_regiao").Value), 0, .Fields("id_regiao").Value), IIf(IsDBNull(.Fields("sg_regiao").Value), "", .Fields("sg_regiao").Value), IIf(IsDBNull(.Fields("ds_regiao").Value), "", .Fields("ds_regiao").Value), IIf(IsDBNull(.Fields("id_material_almox_fase").Value), 0, .Fields("id_material_almox_fase").Value), IIf(IsDBNull(.Fields("ds_material_almox_fase").Value), "", .Fields("ds_material_almox_fase").Value), IIf(IsDBNull(.Fields("id_material_almox_neutro").Value), 0, .Fields("id_material_almox_neutro").Value), IIf(IsDBNull(.Fields("ds_material_almox_neutro").Value), "", .Fields("ds_material_almox_neutro").Value)))
                        End If
                        ' Closed only inside the open-state branch, after the record has been
                        ' built, so the returned list holds plain values and no live ADO
                        ' reference.
                        .Close()
                    End If
                End With
            End If
            ' Reached both on success and when the query or state checks fail, in which case the
            ' list is still Nothing.
            Return v_Cls_Call_Extension
        Catch ex As Exception
            ' Any exception, including a column missing from the view or a value that will not
            ' convert, is swallowed and reported only as Nothing, indistinguishable from an id
            ' with no row.
            Return Nothing
        End Try

    End Function


End Class
