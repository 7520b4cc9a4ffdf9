''' <summary>
''' Keeps six settings in private fields behind properties that store and return values without
''' checks, plus a public ID field. Year is held as a String, so it is never parsed or
''' range-checked, while Ballpark is an Integer. As fields of a Serializable class, the private
''' backing fields are stored with the object.
''' </summary>
<System.Serializable()> _
Public Class c_TeamOptions

    Private m_Year As String
    Private m_Name As String
    Private m_ShortN As String
    Private m_Manager As String
    Private m_Ballpark As Integer

    Private m_EMail As String

    ''' <summary>
    ''' A public field rather than a property, unlike the other settings.
    ''' </summary>
    Public ID As Integer


    ''' <summary>
    ''' Accepts any string unchanged, including Nothing or an empty one.
    ''' </summary>
    Public Property Year() As String
        Get
            Return m_Year
        End Get
        Set(ByVal Value As String)
            m_Year = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property ShortN() As String
        Get
            Return m_ShortN
        End Get
        Set(ByVal Value As String)
            m_ShortN = Value
        End Set
    End Property

    Public Property Manager() As String
        Get
            Return m_Manager
        End Get
        Set(ByVal Value As String)
            m_Manager = Value
        End Set
    End Property

    Public Property EMail() As String
        Get
            Return m_EMail
        End Get
        Set(ByVal Value As String)
            m_EMail = Value
        End Set
    End Property

    ''' <summary>
    ''' Any integer is stored, with no range check.
    ''' </summary>
    Public Property Ballpark() As Integer
        Get
            Return m_Ballpark
        End Get
        Set(ByVal Value As Integer)
            m_Ballpark = Value
        End Set
    End Property

End Class
