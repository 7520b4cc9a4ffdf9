Imports System.Collections.ObjectModel
''' <summary>
''' The constructor creates all seven collections empty. ThisGame, StartGame, NoGames and LastGame
''' start at 0 and InProgress at False.
''' </summary>
<System.Serializable()> _
Public Class c_RTSDB

    ''' <summary>
    ''' Public fields with no checks: any caller can replace a collection or set the counters to any
    ''' value, and nothing here keeps the collections equal in length or ties ThisGame, StartGame,
    ''' NoGames and LastGame to them.
    ''' </summary>
    Public Games As ObservableCollection(Of Integer)
    Public GamesAuto As ObservableCollection(Of Boolean)
    Public ThisGame As Integer
    Public StartGame As Integer
    Public NoGames As Integer
    Public GameSet As ObservableCollection(Of Boolean)
    Public Delay As ObservableCollection(Of Integer)
    Public Paused As ObservableCollection(Of Integer)
    Public LastGame As Integer
    Public Started As ObservableCollection(Of Integer)
    Public InProgress As Boolean
    ''' <summary>
    ''' The constructor does not set RTSPitches, so it also starts at 0.
    ''' </summary>
    Public RTSPitches As Integer
    Public SetUp As ObservableCollection(Of Boolean)


    ''' <summary>
    ''' Each instance gets its own new collections, so separate c_RTSDB objects share none unless a
    ''' caller assigns one.
    ''' </summary>
    Public Sub New()
        Games = New ObservableCollection(Of Integer)
        GamesAuto = New ObservableCollection(Of Boolean)
        GameSet = New ObservableCollection(Of Boolean)
        Delay = New ObservableCollection(Of Integer)
        Paused = New ObservableCollection(Of Integer)
        Started = New ObservableCollection(Of Integer)
        SetUp = New ObservableCollection(Of Boolean)
    End Sub


End Class
