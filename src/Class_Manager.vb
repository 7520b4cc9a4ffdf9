''' <summary>
''' Three serializable data holders with no behaviour. c_Manager and c_SingleTeam create their
''' ObservableCollections empty at construction, and those collections raise change notifications on
''' add and remove. c_SingleTeam.Team starts as Nothing while Park is a new instance and DH starts
''' False. c_TeamRLU holds two strings.
''' </summary>
<Serializable()> Public Class c_Manager
    Public Team As New c_ProfileT_DB
    Public Batter As New ObjectModel.ObservableCollection(Of c_ProfileB_DB)
    Public Pitcher As New ObjectModel.ObservableCollection(Of c_ProfileP_DB)
    Public LU As New ObjectModel.ObservableCollection(Of c_LineupsDB)
    Public BatUsage As New ObjectModel.ObservableCollection(Of c_ProfileB_DB)
    Public PitUsage As New ObjectModel.ObservableCollection(Of c_ProfileP_DB)
End Class

<Serializable()> Public Class c_SingleTeam
    Public Team As c_TeamsDB
    Public Batter As New ObjectModel.ObservableCollection(Of c_BattersDB)
    Public Pitcher As New ObjectModel.ObservableCollection(Of c_PitchersDB)
    Public Park As New c_BallParkDB
    Public DH As Boolean = False
End Class

<Serializable()> Public Class c_TeamRLU
    Public LU As String
    Public Fielding As String
End Class
