''' <summary>
''' One scheduled or played game. Every field is part of the serialized form, so renaming or
''' retyping one changes what previously saved data loads into.
''' </summary>
<Serializable()> Public Class c_ScheduleDB
    Public ForFeitTeam As Integer
    Public Night As Boolean
    Public IsScoring As Boolean = False
    Public GamePark As Long
    Public GameLength As Long 'game duration
    Public Neutral As Boolean
    Public FanRating As Integer 'popularity of game 0-1000
    Public BestPlay As Integer 'popularity of best play from box score 0-1000
    Public BestPlayNo As Integer 'best play number stores for pbp
    Public Day As Integer
    Public Month As Integer 'date
    Public Year As Integer
    ''' <summary>
    ''' Indexes 0 and 1, one slot per side; Hits, Errors, PBPScore and the second index of Score use
    ''' the same two slots.
    ''' </summary>
    Public Team(1) As Integer
    Public Archived As Boolean
    Public wp As Integer
    Public LP As Integer
    Public sP As Integer
    Public inn As Integer
    Public Entered As Boolean
    ''' <summary>
    ''' Ten rows by two columns, indexes 0 to 9 by 0 to 1.
    ''' </summary>
    Public Score(9, 1) As Integer
    Public Balanced As Boolean
    Public Hits(1) As Integer
    Public Errors(1) As Integer
    Public Game_No As Integer '0-786 - uniq game no
    Public WPWin As Integer
    Public WPLoss As Integer
    Public LPWin As Integer
    Public LPLoss As Integer
    Public SPS As Integer
    ''' <summary>
    ''' Three rows by two columns.
    ''' </summary>
    Public TeamRecord(2, 1) As Integer
    Public Called As Integer 'time of game enter
    Public Round As Integer 'round of playoffs
    Public Cancelled As Boolean
    Public Ground As Integer
    Public type As Integer
    Public temp3 As Integer
    Public temp4 As Integer
    Public inProgress As Boolean
    'HR notes string
    Public HRString As String
    'MVP String
    Public MVPString As String
    Public MVPScore As Integer
    Public PlayOfGame As String
    Public PlayOfGameScore As Integer
    Public PBPInn As Integer
    Public PBPScoring As String
    Public PBPOuts As Integer
    Public PBPBase As String
    Public PBPScore(1) As Integer
    Public PBPBatter As Integer
    Public PBPPitcher As Integer
    Public PBPRuns As Integer
    Public CanScore As Boolean = True 'set to true for stats: used to stop scoring post playoff update
    Public MVP As Integer = 0
    Public MVPTeam As Integer = 0

    Public bUndo As Boolean = False

End Class
