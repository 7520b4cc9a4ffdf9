' Declares record classes made only of public fields, with no methods, most marked Serializable so
' an object graph of them can be written and read back as a whole. Several classes nest others
' through collections created at construction: c_EncUID holds c_EncIndex lists and c_encAwards
' entries, c_EncYearLog holds c_EncManagerRecord entries, c_EncBox holds c_EncBoxTeam and
' c_EncBoxPBP rows, c_EncBoxTeam holds c_EncBoxPlayer lists, and c_EncHighlights and
' c_EncHitStreak hold c_Stats1_COL_Enc rows. Fixed arrays follow Visual Basic upper-bound sizing,
' so a declaration such as (30) gives 31 slots, indices 0 to 30.
Imports System.Collections.ObjectModel
Imports System.Windows.Controls

<Serializable> Public Class c_encAwards
    Public Year As Integer
    Public Conf As String
    Public UID As Integer
    Public Type As Integer
End Class
<Serializable> Public Class c_EncData
    ''' <summary>
    ''' HTMLUID is a growable Collection of Long created with the object, so Add can be called at
    ''' once without a Nothing check.
    ''' </summary>
    Public HTMLUID As New Collection(Of Long)
    Public HTMLColor As Long
    Public StatCat As Long
    Public FromStats As Boolean
    Public MenuString As String
    Public PlayerLetter As Integer
    Public PlayerID As Integer
    Public PlayerDisplay As Integer
    Public FranchiseDisplay As Integer
    Public PlayerSortID As Integer
    Public StatStart As Integer
    Public StatStop As Integer
    ''' <summary>
    ''' HelpGrid builds a new WPF Grid whenever a c_EncData is constructed, so the object must be
    ''' created on an STA thread, as WPF requires for its elements.
    ''' </summary>
    Public HelpGrid As New Grid
    Public PlayerPitcher As Boolean
    Public FranchiseID As Integer
    ''' <summary>
    ''' FRR and FRY start False; the explicit initializers match the Boolean default.
    ''' </summary>
    Public FRR As Boolean = False
    Public FRY As Boolean = False
End Class
<Serializable> Public Class c_EncSeason
    Public Name As String
    Public Playoff As Boolean
End Class
<Serializable> Public Class c_Encyclopedia
    'All Year Filters
    Public Seasons As New Collection(Of c_EncSeason)
    Public MinPAQualR As Long
    Public MinIPQualR As Long
    Public MinInnQualR As Long
    Public PAQualR As Long
    Public IPQualR As Long
    Public InnQualR As Long
    Public PAQualSR As Long
    Public IPQualSR As Long
    Public InnQualSR As Long
    Public MinPAQualSR As Long
    Public MinIPQualSR As Long
    Public MinInnQualSR As Long
    Public RealStats As Boolean
    Public NoRealStats As Boolean
    Public Playoff As Boolean
    Public PAQualP As Long
    Public IPQualP As Long
    Public InnQualP As Long
    Public PAQualSP As Long
    Public IPQualSP As Long
    Public InnQualSP As Long
    Public HasPlayoff As Boolean
    Public OwnFranchise As Boolean
    ''' <summary>
    ''' Highlights(65, 2) is a two-dimensional array of 66 by 3 flags, indices 0 to 65 and 0 to 2,
    ''' all False until set.
    ''' </summary>
    Public Highlights(65, 2) As Boolean
End Class
<Serializable> Public Class c_EncIndex
    Public TeamID As Long
    Public StatID As Long
    Public YearID As Long
    Public FranchiseID As Long
    Public PosID As Long
    Public bPlayoff As Boolean
End Class
<Serializable> Public Class c_EncUID
    Public UID As String
    Public cName As String
    Public sName As String
    Public StartY As Integer
    Public EndYear As Integer
    ''' <summary>
    ''' Each three-slot stat array spans indices 0 to 2, and each field array spans 0 to 10, eleven
    ''' slots.
    ''' </summary>
    Public BatStatR(2) As Integer 'Right
    Public PitchStatR(2) As Integer
    Public FieldStatR(10) As Integer
    Public BatStatP(2) As Integer 'Played
    Public PitchStatP(2) As Integer
    Public FieldStatP(10) As Integer
    'New Stat Storage
    Public TeamStatBNew As New Collection(Of c_EncIndex)
    Public YearStatBNew As New Collection(Of c_EncIndex)
    Public TeamStatPNew As New Collection(Of c_EncIndex)
    Public YearStatPNew As New Collection(Of c_EncIndex)
    Public TeamStatFNew As New Collection(Of c_EncIndex)
    Public YearStatFNew As New Collection(Of c_EncIndex)

    'End New Stat Storage
    Public Awards As New ObservableCollection(Of c_encAwards)

    Public BioYear As Integer
    Public IsPitcherP As Boolean
    Public IsPitcherR As Boolean
End Class
<Serializable> Public Class c_EncManager
    Public UID As String
    Public cName As String
    Public sName As String
    Public StartY As Integer
    Public EndYear As Integer
    Public Years As Integer
    ''' <summary>
    ''' Unlike c_EncFranchiseRecord, which fixes 16 slots per array, these Single lists grow with
    ''' Add, so their length depends on how many values the filling code adds.
    ''' </summary>
    Public YearStat As New Collection(Of Single)
    Public RealStat As New Collection(Of Single)
End Class
<Serializable> Public Class c_EncFranchiseRecord
    Public StartY As Integer
    Public EndYear As Integer
    Public Years As Integer
    ''' <summary>
    ''' YearStat and RealStat both have upper bound 15, so each holds 16 Single values and any index
    ''' from 0 to 15 exists in both.
    ''' </summary>
    Public YearStat(15) As Single
    Public RealStat(15) As Single
End Class
<Serializable> Public Class c_EncUIDSplits
    Public BatSplits As New Collection(Of c_EncStatsSplit)
    Public BatSplitPark As New Collection(Of c_EncStatsSplit)
    Public BatSplitTeam As New Collection(Of c_EncStatsSplit)
    Public PitchSplits As New Collection(Of c_EncStatsSplit)
    Public PitchSplitPark As New Collection(Of c_EncStatsSplit)
    Public PitchSplitTeam As New Collection(Of c_EncStatsSplit)
End Class
<Serializable> Public Class c_EncTeams
    Public Name As String
    Public Nickname As String
    Public BColour As Long
    Public FColour As Long
    Public HColour As Long
    Public Franchise As Integer
    Public sName As String
End Class
<Serializable> Public Class c_EncYearLog
    Public Team As Integer
    Public Year As Integer
    Public League As String
    Public Playoff As String
    Public bFullSeason As Boolean
    ''' <summary>
    ''' ReplayStats and RealStats share upper bound 13, giving 14 slots each, so an index valid in
    ''' one is valid in the other.
    ''' </summary>
    Public ReplayStats(13) As Single
    Public RealStats(13) As Single
    Public Manager As New Collection(Of c_EncManagerRecord)
End Class
<Serializable> Public Class c_EncManagerRecord
    Public Name As String
    Public ReplayW As Integer
    Public ReplayL As Integer
    Public RealW As Integer
    Public RealL As Integer
End Class
<Serializable> Public Class c_EncStatsSplit
    Public Team As Integer
    Public Year As Integer
    Public Park As Integer
    Public FPos As Integer
    Public UID As Long
    Public bFullSeason As Boolean
    ''' <summary>
    ''' ReplayStats has 31 slots, indices 0 to 30, the same size as the stat arrays in c_EncStats.
    ''' </summary>
    Public ReplayStats(30) As Single
End Class
<Serializable> Public Class c_EncStats
    Public Franchise As Integer
    Public Team As Integer
    Public Year As Integer
    Public UID As Long
    Public PicTeam As String
    Public PicYear As Integer
    Public Pitcher As Long
    Public FPos As Integer
    Public bPlayoff As Boolean
    ''' <summary>
    ''' RealStats and ReplayStats share upper bound 30, so any index from 0 to 30 is valid in both.
    ''' </summary>
    Public RealStats(30) As Single
    Public ReplayStats(30) As Single
End Class
<Serializable> Public Class c_EncUserOptions
    ''' <summary>
    ''' Help(20) gives 21 flags, all False until set, while Sounds starts True.
    ''' </summary>
    Public Help(20) As Boolean
    Public Sounds As Boolean = True
    Public Typewriter As Boolean = False
End Class
<Serializable> Public Class c_Stats1_COL_Enc
    ''' <summary>
    ''' Data(7) holds eight Single values, indices 0 to 7.
    ''' </summary>
    Public Data(7) As Single
End Class
<Serializable> Public Class c_EncHighlights
    Public Type As Integer
    Public UID As Integer
    Public GID As Integer
    Public GameTeam As Integer
    Public StatsNew As New ObservableCollection(Of c_Stats1_COL_Enc)
    Public HighStat As Integer
    Public bPlayoff As Boolean
    Public Text As String
End Class
<Serializable> Public Class c_EncBoxPlayer
    Public Name As String
    Public Stats(20) As Single
End Class
<Serializable> Public Class c_EncBoxTeam
    Public ID As Integer
    ''' <summary>
    ''' Stats(5) has six slots; BatDetail, FieldDetail and BRDetail hold 14, 5 and 4 strings.
    ''' </summary>
    Public Stats(5) As Integer
    ''' <summary>
    ''' Inns is declared without a size, so it stays Nothing until code assigns an array, and
    ''' reading its Length before then throws NullReferenceException.
    ''' </summary>
    Public Inns() As String
    Public Batting As New Collection(Of c_EncBoxPlayer)
    Public BatDetail(13) As String
    Public FieldDetail(4) As String
    Public BRDetail(3) As String
    Public Pitching As New Collection(Of c_EncBoxPlayer)
End Class
<Serializable> Public Class c_EncBox
    Public Teams As New ObservableCollection(Of c_EncBoxTeam)
    Public Day As Integer
    Public Month As Integer
    Public Year As Integer
    Public Park As Integer
    ''' <summary>
    ''' WLS has no initializer and stays Nothing, while Footer starts as an empty string.
    ''' </summary>
    Public WLS As String
    Public Footer As String = ""
    Public PBP As New ObservableCollection(Of c_EncBoxPBP)
End Class
<Serializable> Public Class c_EncBoxPBP
    Public Inn As Integer
    Public Header As Boolean
    Public Footer As Boolean
    Public BoxSub As Boolean
    Public Note As Boolean
    Public Score As String
    Public OutsRuns As String
    Public ROB As String
    Public Pitcher As String
    Public Batter As String
    Public Detail As String
    Public Chart As String
End Class
<Serializable> Public Class c_EncHitStreak
    Public UID As Integer
    ''' <summary>
    ''' Day, Month and Year each have three slots, indices 0 to 2, while Team has four, indices 0 to
    ''' 3.
    ''' </summary>
    Public Day(2) As Integer
    Public Month(2) As Integer
    Public Year(2) As Integer
    Public Team(3) As Integer
    Public StatsNew As New ObservableCollection(Of c_Stats1_COL_Enc)
    Public HighStat As Integer
    Public bPlayoff As Boolean
End Class
<Serializable> Public Class c_EncGame
    Public Day As Integer
    Public Month As Integer
    Public Year As Integer
    ''' <summary>
    ''' Teams, Runs, Hits and Errors each have upper bound 1, so each holds two values at indices 0
    ''' and 1.
    ''' </summary>
    Public Teams(1) As Integer
    Public Runs(1) As Integer
    Public Hits(1) As Integer
    Public Errors(1) As Integer
    Public Winner As Integer
    Public Inns As Integer
    Public Park As Integer
End Class
