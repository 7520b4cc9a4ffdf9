' Program-wide state: the globals every part of the program reads and sets.
Module m_Def_Globals
    ''' <summary>
    ''' The season window reads and sets three of its members: TeamMenu (the tab number taken from
    ''' the tab's name; when it is 7, a tab change stores the usage first), Team (the ID held in the
    ''' team list's Tag) and NoNo, which makes the team list ignore its changes while it is set.
    ''' </summary>
    Public glData As New c_Data
    Public glGame As New Collection(Of c_Game)
    Public glGA As New Collection(Of c_GA)
    Public glYear As String = ""
    Public glSeasons As New Collection(Of String)
    Public glSeasonStatus As New Collection(Of Boolean)
    ''' <summary>
    ''' This list, the next two and glTradesDB are ObservableCollection, which raises
    ''' CollectionChanged on each add, remove or replace, so bindings see the changes. The other
    ''' lists here are plain Collection(Of T) and raise no such event.
    ''' </summary>
    Public glBattersDB As New ObservableCollection(Of c_BattersDB)
    Public glPitchersDB As New ObservableCollection(Of c_PitchersDB)
    Public glTeamsDB As New ObservableCollection(Of c_TeamsDB)
    Public glScheduleDB As New Collection(Of c_ScheduleDB)
    Public glUIDDB As New Collection(Of c_UIDDB)
    Public glParkDB As New Collection(Of c_BallParkDB)
    Public glConfDB As New Collection(Of c_ConfDB)
    Public glTeamGamesDB As New Collection(Of c_TGames_COL)
    Public glStandingsDB As New Collection(Of c_StandingsDB)
    Public glHighlightsDB As New Collection(Of c_HighlightsDB)
    Public glMiscDB As New c_MiscDB
    Public glDivDB As New Collection(Of c_DivDB)
    Public glStandingsDB_C As New Collection(Of c_StandingsDB)
    Public glPitchCardsDB As New Collection(Of c_PitchersDB)
    Public glRLUDB As New Collection(Of c_LineupsDB)
    Public glBatCardsDB As New Collection(Of c_BattersDB)
    Public glTransactionsDB As New Collection(Of c_TransactionsDB)
    Public glODRDB As New Collection(Of c_TransactionsDB)
    Public glGameLog_B As New Collection(Of c_TGames_COL)
    Public glGameLog_P As New Collection(Of c_TGames_COL)
    Public glGenericPC As New Collection(Of c_BattersDB)
    Public glRep As New c_Rep
    Public glSplitStats As New Collection(Of c_Stats1_COL)
    ''' <summary>
    ''' Arrays declared without bounds, like this one, glAwards and the glSeries arrays, hold
    ''' Nothing until a ReDim or an assignment gives them one. Indexing them before that throws
    ''' NullReferenceException.
    ''' </summary>
    Public glSplitStatsSort() As Integer
    Public glPTStatsP As New Collection(Of c_Stats3_COL)
    Public glPTStatsB As New Collection(Of c_Stats3_COL)
    Public glPTStatsF As New Collection(Of c_Stats2_COL)
    Public glPStatsP As New Collection(Of c_Stats3_COL)
    Public glLogP As New Collection(Of c_Stats1_COL)
    Public glSeriesP(,) As Single
    Public glPStatsB As New Collection(Of c_Stats3_COL)
    Public glSeriesB(,) As Single
    Public glSeriesP_S() As Single
    Public glSeriesR(,) As Single
    Public glTGBDB As New Collection(Of c_Stats2_COL)
    Public glSplits As New Collection(Of c_Stats1_COL)
    Public glSeriesB_S() As Single
    Public glPStatsF As New Collection(Of c_Stats2_COL)
    Public glLogB As New Collection(Of c_Stats1_COL)
    Public glWC As New Collection(Of c_Stats1_COL)
    Public glTStatsF As New Collection(Of c_Stats3_COL)
    Public glTStatsB As New Collection(Of c_Stats3_COL)
    Public glTStatsP As New Collection(Of c_Stats3_COL)
    Public glBatStreaksDB As New Collection(Of c_Stats1_COL)
    Public glLogB_Index As New Collection(Of c_Stats1_COL)
    Public glLogP_Index As New Collection(Of c_Stats1_COL)
    Public glAwards() As c_Awards
    Public glcFIP As New Collection(Of Single)
    Public glSeasonOptions As New c_SeasonOptions
    Public glUserOptions As New c_UserOptions
    Public glComm As New c_Comm
    Public glRTS As New c_RTSDB
    Public glAnim As New c_Animation
    ''' <summary>
    ''' In VB the number given is the upper index, so this holds five images, 0 to 4, each Nothing
    ''' until it is set.
    ''' </summary>
    Public glDiceImage(4) As Image
    ''' <summary>
    ''' 16 by 25 strings; each is Nothing, not empty, until it is filled.
    ''' </summary>
    Public glRaftTables(15, 24) As String
    Public glTBC As New Collection(Of String)
    Public glErrorAdjust(36, 3) As Integer
    ''' <summary>
    ''' The bounds 3, 11 and 10 give 4 × 12 × 11 = 528 integers, all 0 until they are filled.
    ''' </summary>
    Public glBunt(3, 11, 10) As Integer
    ''' <summary>
    ''' The array has 433 rows by 33 columns, which is 14,289 Single values.
    ''' </summary>
    Public glWPA(432, 32) As Single
    Public glSub As New c_Sub
    Public glWeek As New c_Week
    Public glPlayoff As New c_PlayoffsDB
    Public glDraft As New c_Draft
    Public glST As New c_SingleTeam
    Public glTradesDB As New ObservableCollection(Of c_TransactionsDB)
    Public glAI As New c_AI
    Public glAIPHSituations As New Collection(Of c_AIPHSituation)
    Public glAIOptions As New c_AIOptions
    Public glAIBands(8, 3) As String
    Public glSound As New c_Sound
    Public glInternet As New c_Internet
    ''' <summary>
    ''' The writer and this stream start as Nothing and are not created with the module; they must
    ''' be opened before use.
    ''' </summary>
    Public glWebSR As StreamWriter
    Public glWebFS As FileStream
    Public glEncList As New Collection(Of String)
    ''' <summary>
    ''' A DispatcherTimer made without a dispatcher belongs to the thread that creates it. These
    ''' seven timers therefore tick on the thread that runs this module's initialisers.
    ''' </summary>
    Public gltmr_Radio As New DispatcherTimer
    Public gltmr_Dice As New DispatcherTimer
    Public gltmr_AC As New DispatcherTimer
    Public gltmr_Sound As New DispatcherTimer
    Public gltmr_MainSound As New DispatcherTimer
    Public gltmr_SlideShow As New DispatcherTimer
    Public gltmr_Internet As New DispatcherTimer
    Public glColours As New c_Colors
    Public glTeamSort() As Integer
    Public glTemplate As New Collection(Of c_Template)
    Public glParkSort() As Integer
    Public glParkSortFull() As Integer
    Public glFranchise() As String
    Public glFranchiseY() As Integer
    Public glFranchiseL() As String
    Public glTeamRLU As New Collection(Of c_TeamRLU)
    Public glTempTeamName() As String
    Public glTestBalk As Integer
    ''' <summary>
    ''' The season window's Loaded handler sets this to the primary screen's height; before that it
    ''' is 0.
    ''' </summary>
    Public glScreenHeight As Double
    ''' <summary>
    ''' Once the array is sized, each cell is Nothing until a c_StandingsDB is put in it.
    ''' </summary>
    Public glTempStandings(,) As c_StandingsDB
    ''' <summary>
    ''' This is Nothing until the season window's Loaded handler stores the window here.
    ''' </summary>
    Public glSeasonW As w_Season
    Public globjAppSentinel As New AppSentinel
End Module
