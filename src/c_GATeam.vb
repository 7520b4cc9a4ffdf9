''' <summary>
''' Friend, serializable per-team record whose constructor creates five empty observable
''' collections: InnScore, PitchStats, BatStats and the two roster ID lists. None of them is Nothing
''' on a new instance. The remaining integers start at zero, and BoxOrder starts as Nothing.
''' </summary>
<System.Serializable()> _
Friend Class c_GATeam

    Public id As Integer
    ''' <summary>
    ''' An ObservableCollection raises CollectionChanged on every add, remove or replace.
    ''' </summary>
    Public InnScore As System.Collections.ObjectModel.ObservableCollection(Of Integer)
    Public PitchStats As System.Collections.ObjectModel.ObservableCollection(Of c_PitchStats)
    Public BatStats As System.Collections.ObjectModel.ObservableCollection(Of c_BatStats)
    Public PitchRosterID As System.Collections.ObjectModel.ObservableCollection(Of Integer)
    Public BatRosterID As System.Collections.ObjectModel.ObservableCollection(Of Integer)
    Public wp As Integer
    Public LP As Integer
    Public sP As Integer
    Public Score As Integer
    Public Hits As Integer
    Public Errors As Integer
    Public LOB As Integer
    Public DP As Integer

    ''' <summary>
    ''' Not initialised, so it is Nothing until assigned.
    ''' </summary>
    Public BoxOrder As String

    Public Wins As Integer
    Public Losses As Integer
    Public Streak As Integer
    Public DivPos As Integer
    Public DH As Integer
    Public Sub New()

        InnScore = New System.Collections.ObjectModel.ObservableCollection(Of Integer)
        PitchStats = New System.Collections.ObjectModel.ObservableCollection(Of c_PitchStats)
        BatStats = New System.Collections.ObjectModel.ObservableCollection(Of c_BatStats)

        PitchRosterID = New System.Collections.ObjectModel.ObservableCollection(Of Integer)
        BatRosterID = New System.Collections.ObjectModel.ObservableCollection(Of Integer)


    End Sub
End Class
