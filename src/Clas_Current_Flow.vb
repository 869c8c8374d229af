''' <summary>
''' Plain holder for two separate groups of values: a layer group (a layer and its parent layer,
''' each with an Integer type and a Double value, plus a Long sequence) and an identifier group (six
''' Double ids, two of them paired with Integer positions). Each constructor fills only one group,
''' so the other group keeps its default of zero until set through the properties. Sequence is set
''' by neither constructor. Every property reads or overwrites its backing field directly with no
''' checks, so zero, negative or repeated values are all accepted.
''' </summary>
Public Class Clas_Current_Flow
#Region "Propriedades"
#Region "Layer"
    Dim _type_layer As Integer
    Property Type_Layer As Integer
        Get
            Return _type_layer
        End Get
        Set(value As Integer)
            _type_layer = value
        End Set
    End Property

    Dim _layer As Double
    Property Layer As Double
        Get
            Return _layer
        End Get
        Set(value As Double)
            _layer = value
        End Set
    End Property

    Dim _type_layer_parent As Integer
    Property Type_Layer_Parent As Integer
        Get
            Return _type_layer_parent
        End Get
        Set(value As Integer)
            _type_layer_parent = value
        End Set
    End Property

    Dim _layer_parent As Double
    Property Layer_Parent As Double
        Get
            Return _layer_parent
        End Get
        Set(value As Double)
            _layer_parent = value
        End Set
    End Property

    ''' <summary>
    ''' Neither constructor assigns Sequence, so it reads 0 until a caller sets it.
    ''' </summary>
    Dim _sequence As Long
    Property Sequence As Long
        Get
            Return _sequence
        End Get
        Set(value As Long)
            _sequence = value
        End Set
    End Property

#End Region

#Region "Current Flow"
    ''' <summary>
    ''' Ids are held as Double, so whole-number ids stay exact only up to 2^53
    ''' (9,007,199,254,740,992). Above that, two neighbouring ids can round to the same value and
    ''' compare equal.
    ''' </summary>
    Dim _id As Double
    Property Id As Double
        Get
            Return _id
        End Get
        Set(value As Double)
            _id = value
        End Set
    End Property

    Dim _id_subestation As Double
    Property Id_Subestation As Double
        Get
            Return _id_subestation
        End Get
        Set(value As Double)
            _id_subestation = value
        End Set
    End Property

    Dim _id_feeder As Double
    Property Id_Feeder As Double
        Get
            Return _id_feeder
        End Get
        Set(value As Double)
            _id_feeder = value
        End Set
    End Property

    Dim _id_unity_disconnector As Double
    Property Id_Unity_Disconnector As Double
        Get
            Return _id_unity_disconnector
        End Get
        Set(value As Double)
            _id_unity_disconnector = value
        End Set
    End Property

    Dim _id_notable_point_1 As Double
    Property Id_Notable_Point_1 As Double
        Get
            Return _id_notable_point_1
        End Get
        Set(value As Double)
            _id_notable_point_1 = value
        End Set
    End Property

    ''' <summary>
    ''' Position_1 goes with Id_Notable_Point_1, and Position_2 with Id_Notable_Point_2, only
    ''' through the argument order of the second constructor. No code here checks or enforces that
    ''' pairing.
    ''' </summary>
    Dim _position_1 As Integer
    Property Position_1 As Integer
        Get
            Return _position_1
        End Get
        Set(value As Integer)
            _position_1 = value
        End Set
    End Property

    Dim _id_notable_point_2 As Double
    Property Id_Notable_Point_2 As Double
        Get
            Return _id_notable_point_2
        End Get
        Set(value As Double)
            _id_notable_point_2 = value
        End Set
    End Property

    Dim _position_2 As Integer
    Property Position_2 As Integer
        Get
            Return _position_2
        End Get
        Set(value As Integer)
            _position_2 = value
        End Set
    End Property

#End Region
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Sets only the four layer values. Every Id, Id_* and Position_* property is left at 0, so a
    ''' reader cannot tell an id that was never set from an id that is really 0.
    ''' </summary>
    Sub New(ByVal p_Type_Layer As Integer,
            ByVal p_Layer As Double,
            ByVal p_Type_Layer_Parent As Integer,
            ByVal p_Layer_Parent As Double)

        Type_Layer = p_Type_Layer
        Layer = p_Layer
        Type_Layer_Parent = p_Type_Layer_Parent
        Layer_Parent = p_Layer_Parent
    End Sub

    ''' <summary>
    ''' The class has no parameterless constructor, so every instance must come through one of these
    ''' two. This one leaves Type_Layer, Layer, the parent values and Sequence at 0. Arguments bind
    ''' by position, and five of them are Double, so swapping two ids compiles without any warning.
    ''' </summary>
    Sub New(ByVal p_Id As Double,
            ByVal p_Id_Subestation As Double,
            ByVal p_Id_Feeder As Double,
            ByVal p_Id_Unity_Disconnector As Double,
            ByVal p_Id_Notable_Point_1 As Double,
            ByVal p_Position_1 As Integer,
            ByVal p_Id_Notable_Point_2 As Double,
            ByVal p_Position_2 As Integer)

        Id = p_Id
        Id_Subestation = p_Id_Subestation
        Id_Feeder = p_Id_Feeder
        Id_Unity_Disconnector = p_Id_Unity_Disconnector
        Id_Notable_Point_1 = p_Id_Notable_Point_1
        Position_1 = p_Position_1
        Id_Notable_Point_2 = p_Id_Notable_Point_2
        Position_2 = p_Position_2


    End Sub
#End Region
End Class
