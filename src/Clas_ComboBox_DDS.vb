''' <summary>
''' Serves as an item for list controls: it pairs a Long id with display text, and ToString returns
''' that text, so a control that shows items through ToString displays it. Four constructors fill
''' different subsets of the fields and leave the rest at their type defaults.
''' </summary>
Public Class Clas_ComboBox_DDS

    Private iintId As Long
    Private istrText As String
    Private iblnModo As Boolean
    Private iImagem As Image
    Private istrFilter_User As String
    Private istrFilter_System As String

    ''' <summary>
    ''' Modo stays False, while Imagem and both filter strings stay Nothing, because those fields
    ''' have no initializers.
    ''' </summary>
    Sub New(ByVal pintId As Long, ByVal pstrText As String)
        iintId = pintId
        istrText = pstrText
    End Sub

    ''' <summary>
    ''' pblnMod is stored as Modo, and Imagem and the filters remain Nothing.
    ''' </summary>
    Sub New(ByVal pintId As Long, ByVal pstrText As String, ByVal pblnMod As Boolean)
        iintId = pintId
        istrText = pstrText
        iblnModo = pblnMod
    End Sub

    Sub New(ByVal pintId As Long, ByVal pstrText As String, ByVal pblnMod As Boolean, ByVal pImagem As Image)
        iintId = pintId
        istrText = pstrText
        iblnModo = pblnMod
        iImagem = pImagem
    End Sub

    ''' <summary>
    ''' Here the Key_User argument becomes the display text, so both Text and ToString return it,
    ''' while Modo stays False and Imagem stays Nothing.
    ''' </summary>
    Sub New(ByVal Id As Long, ByVal Key_User As String, ByVal Filter_User As String, ByVal Filter_System As String)
        iintId = Id
        istrText = Key_User
        istrFilter_User = Filter_User
        istrFilter_System = Filter_System
    End Sub


    Public Property Id() As Long
        Get
            Return iintId
        End Get

        Set(ByVal Value As Long)
            iintId = Value
        End Set
    End Property

    Public Property Text() As String

        Get
            Return istrText
        End Get

        Set(ByVal Value As String)
            istrText = Value
        End Set
    End Property

    Public Property Modo() As Boolean
        Get
            Return iblnModo
        End Get

        Set(ByVal Value As Boolean)
            iblnModo = Value
        End Set
    End Property

    Public Property Imagem() As Image
        Get
            Return iImagem
        End Get

        Set(ByVal Value As Image)
            iImagem = Value
        End Set
    End Property

    Public Property Filter_User() As String
        Get
            Return istrFilter_User
        End Get
        Set(ByVal Value As String)
            istrFilter_User = Value
        End Set
    End Property

    Public Property Filter_System() As String
        Get
            Return istrFilter_System
        End Get
        Set(ByVal Value As String)
            istrFilter_System = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns istrText exactly as stored, so it returns Nothing if Text has been set to Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return istrText
    End Function

End Class
