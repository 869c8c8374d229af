''' <summary>
''' Records one per-user entry, keyed by a user id and a user name, that gives an Fr name a height
''' and a width, using plain accessors over private fields.
''' </summary>
Public Class Clas_Cnf_User_Frm
    Private _id As Double = 0
    Public Property Id() As Double
        Get
            Return _id
        End Get
        Set(ByVal value As Double)
            _id = value
        End Set
    End Property

    Private _id_user As Double = 0
    Public Property Id_User() As Double
        Get
            Return _id_user
        End Get
        Set(ByVal value As Double)
            _id_user = value
        End Set
    End Property

    Private _ds_user As String = String.Empty
    Public Property Ds_User() As String
        Get
            Return _ds_user
        End Get
        Set(ByVal value As String)
            _ds_user = value
        End Set
    End Property

    Private _fr_name As String = String.Empty
    Public Property Fr_Name() As String
        Get
            Return _fr_name
        End Get
        Set(ByVal value As String)
            _fr_name = value
        End Set
    End Property

    ''' <summary>
    ''' The 600 and 800 initializers hold only until the constructor body runs, and the constructor
    ''' always assigns p_Fr_Height and p_Fr_Width, so a caller who wants these values must pass them
    ''' explicitly.
    ''' </summary>
    Private _fr_height As Integer = 600
    Public Property Fr_Height() As Integer
        Get
            Return _fr_height
        End Get
        Set(ByVal value As Integer)
            _fr_height = value
        End Set
    End Property

    Private _fr_width As Integer = 800
    Public Property Fr_Width() As Integer
        Get
            Return _fr_width
        End Get
        Set(ByVal value As Integer)
            _fr_width = value
        End Set
    End Property

    ''' <summary>
    ''' No range check is made, so zero or negative heights and widths are stored as given.
    ''' </summary>
    Public Sub New(ByVal p_Id As Double, p_Id_User As Double, p_Ds_User As String, ByVal p_Fr_Name As String, p_Fr_Height As Integer, ByVal p_Fr_Width As Integer)
        Id = p_Id
        Id_User = p_Id_User
        Ds_User = p_Ds_User
        Fr_Name = p_Fr_Name
        Fr_Height = p_Fr_Height
        Fr_Width = p_Fr_Width

    End Sub

End Class
