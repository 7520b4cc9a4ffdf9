''' <summary>
''' Serializable record with 63-element team arrays, six-element per-round arrays and 32 game
''' strings. SplitBracket is its only property, and it simply stores and returns its backing field.
''' </summary>
<System.Serializable()> _
Public Class c_PlayoffsDB

    Public Day As Integer
    Public Month As Integer
    Public Year As Integer
    ''' <summary>
    ''' POTeams and POTeamsOriginal are separate arrays of equal size, and nothing here copies
    ''' between them.
    ''' </summary>
    Public POTeams(62) As Integer
    Public POTeamsOriginal(62) As Integer
    Public Round(5) As String
    Public GameString(31) As String
    Public StartRound As Integer
    Public RestDays(5) As Integer
    Public SeriesLength(5) As Integer
    Public Seed(62) As Integer

    Private m_SplitBracket As Boolean

    Public Property SplitBracket() As Boolean
        Get
            Return m_SplitBracket
        End Get
        Set(ByVal Value As Boolean)
            m_SplitBracket = Value
        End Set
    End Property
End Class
