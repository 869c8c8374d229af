''' <summary>
''' Stores one per-user entry, keyed by a user id and a user name, that links an Fr name and an Ob
''' name to two Integer values, Cl_User and Dp_User. All properties are plain accessors, and the
''' constructor fills every one of them.
''' </summary>
Public Class Clas_Cnf_User_Display_Index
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

    Private _ob_name As String = String.Empty
    Public Property Ob_Name() As String
        Get
            Return _ob_name
        End Get
        Set(ByVal value As String)
            _ob_name = value
        End Set
    End Property

    ''' <summary>
    ''' Cl_User and Dp_User are Integers while the ids are Doubles, so these two cannot hold
    ''' fractions and start at 0.
    ''' </summary>
    Private _cl_user As Integer = 0
    Public Property Cl_User() As Integer
        Get
            Return _cl_user
        End Get
        Set(ByVal value As Integer)
            _cl_user = value
        End Set
    End Property

    Private _dp_user As Integer = 0
    Public Property Dp_User() As Integer
        Get
            Return _dp_user
        End Get
        Set(ByVal value As Integer)
            _dp_user = value
        End Set
    End Property

    ''' <summary>
    ''' Parameters without an explicit ByVal are still passed by value in Visual Basic .NET, so the
    ''' mix of marked and unmarked parameters does not change behaviour; Id_User and Ds_User are
    ''' stored without any check that they match.
    ''' </summary>
    Public Sub New(ByVal p_Id As Double, p_Id_User As Double, p_Ds_User As String, ByVal p_Fr_Name As String, p_Ob_Name As String, ByVal p_Cl_User As Integer, p_Dp_user As Integer)
        Id = p_Id
        Id_User = p_Id_User
        Ds_User = p_Ds_User
        Fr_Name = p_Fr_Name
        Ob_Name = p_Ob_Name
        Cl_User = p_Cl_User
        Dp_User = p_Dp_user
    End Sub
End Class
