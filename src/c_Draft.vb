' Creates three empty collections on construction, so Order, StoreOrder and Teams are never
' Nothing on a new instance, while every other public field starts at its default of zero, False
' or Nothing. Six private fields sit behind properties whose getters and setters pass values
' straight through without checks. Any integer, negative or zero included, is therefore accepted
' for MaxRounds, AI_Games and DelayAI. Teams holds c_DraftAI entries, each of which creates its
' own empty AIPref collection when constructed.
Imports System.Collections.ObjectModel

<System.Serializable()> _
Public Class c_Draft

    Public StartsRatio As Single
    Public DraftRole As Integer
    Public SingleTeam As Boolean
    Public Auto As Boolean
    Public Over As Boolean
    ''' <summary>
    ''' Order and StoreOrder are separate collections, and nothing here copies one into the other.
    ''' </summary>
    Public Order As System.Collections.ObjectModel.Collection(Of Integer)
    Public StoreOrder As System.Collections.ObjectModel.Collection(Of Integer)
    Public Round As Integer
    Public Pick As Integer
    Public Type As Integer
    Public Started As Boolean
    Public LastPicked As Integer
    Public LinePick As Integer
    Public SinglePlayer As Integer
    Public Teams As System.Collections.ObjectModel.Collection(Of c_DraftAI)
    Public PoolName As String
    Public Skipped As Integer
    Public AutoFinish As Boolean

    ''' <summary>
    ''' Backing fields for the properties below. As fields of a Serializable class, they are stored
    ''' with the object even though they are Private.
    ''' </summary>
    Private m_AI_Games As Integer
    Private m_MaxRounds As Integer
    Private m_StopAI As Boolean
    Private m_DelayAI As Integer
    Private m_DisplayAI As Boolean
    Private m_ClickAI As Boolean

    Public Sub New()
        Order = New System.Collections.ObjectModel.Collection(Of Integer)
        StoreOrder = New System.Collections.ObjectModel.Collection(Of Integer)
        Teams = New System.Collections.ObjectModel.Collection(Of c_DraftAI)
    End Sub


    ''' <summary>
    ''' Stores and returns m_StopAI unchanged, and the five properties below follow the same
    ''' pattern.
    ''' </summary>
    Public Property StopAI() As Boolean
        Get
            Return m_StopAI
        End Get
        Set(ByVal Value As Boolean)
            m_StopAI = Value
        End Set
    End Property

    Public Property MaxRounds() As Integer
        Get
            Return m_MaxRounds
        End Get
        Set(ByVal Value As Integer)
            m_MaxRounds = Value
        End Set
    End Property

    Public Property AI_Games() As Integer
        Get
            Return m_AI_Games
        End Get
        Set(ByVal Value As Integer)
            m_AI_Games = Value
        End Set
    End Property

    Public Property DelayAI() As Integer
        Get
            Return m_DelayAI
        End Get
        Set(ByVal Value As Integer)
            m_DelayAI = Value
        End Set
    End Property

    Public Property DisplayAI() As Boolean
        Get
            Return m_DisplayAI
        End Get
        Set(ByVal Value As Boolean)
            m_DisplayAI = Value
        End Set
    End Property

    Public Property ClickAI() As Boolean
        Get
            Return m_ClickAI
        End Get
        Set(ByVal Value As Boolean)
            m_ClickAI = Value
        End Set
    End Property


End Class
