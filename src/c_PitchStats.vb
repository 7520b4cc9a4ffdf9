''' <summary>
''' Per-game pitching line. Each counter with bound 2 holds three entries, index 0 to 2, and Hits(4,
''' 2) is 5 x 3.
''' </summary>
<System.Serializable()> _
Friend Class c_PitchStats


    Public id As Integer
    Public sH(2) As Integer
    Public sF(2) As Integer
    Public IP(2) As Integer
    Public Hits(4, 2) As Integer
    Public Balk(2) As Integer
    Public BF(2) As Integer
    Public r(2) As Integer
    Public eR(2) As Integer
    Public BB(2) As Integer
    Public IBB(2) As Integer
    Public k(2) As Integer
    Public wp(2) As Integer
    Public HBP(2) As Integer
    ''' <summary>
    ''' win, Save and Lose are single Integers and are not split like the counters above.
    ''' </summary>
    Public win As Integer
    Public Save As Integer
    Public Lose As Integer
    Public DP(2) As Integer
    Public Tired As Boolean

    Public Left As Boolean


    Public Save3 As Boolean
    Public SaveTR As Boolean
    Public Cum_Balk As Integer
    Public Cum_WP As Integer
    Public Cum_IBB As Integer
    Public Cum_HBP As Integer

    Public Injured As Boolean
    Public ForcedB As Integer
    Public AddBF As Integer
    Public Ejected As Boolean
    Public SSZ As Boolean
    Public AutoStrike As Integer

    Public LossOfCommand As Boolean
    Public BFOnB As Integer     '// Will cover how much BF in Innings pitched during a situation
    Public BFOnB_T As Integer     '// Will cover how much BF in Innings pitched during a situation

    ''' <summary>
    ''' BFBoost is a Boolean here, while c_PitchersG.BFBoost is an Integer. They are separate
    ''' fields.
    ''' </summary>
    Public BFBoost As Boolean
    Public BFBoostCheck As Boolean

    '//Earned Run help
    Public EHCheck As Boolean
    Public EHBaserunners As Integer
    Public TempB As Boolean
    Public ERA As Single    'This is only set when it is three outs
    Public FailedEH As Boolean
    Public BFBoostNo As Integer
    Public TempRoll As Boolean = False

    Public PHFor As Boolean

    Public MVP As Integer

    Public Track_BS As Integer
    Public Track_Hold As Integer
    ''' <summary>
    ''' Track_BAA is the only Single among the Track_ fields.
    ''' </summary>
    Public Track_BAA As Single
    Public Track_ABA As Integer
    Public Track_HA As Integer
    Public Track_QS As Integer
    Public Track_IBB As Integer
    Public Track_HBP As Integer
    Public Track_WP As Integer
    Public Track_Balk As Integer
    Public Track_BS_Cum As Integer
    Public Track_Hold_Cum As Integer
    Public Track_18 As Integer
    Public Track_SaveSit As Integer
    Public Track_SmallStrikeZone As Integer
    Public Track_W As Integer
    Public Track_L As Integer
    Public Track_K As Integer

    '//Stat Tracking
    Private _stat_Tracking As Double

    Public EH_Stat As Boolean
    Public RunOnB As Integer    '//Will count how many runners are on base T vs (BS)
    Public HitONB As Integer    '//Will count how many hits are with runners on base T vs (Hits) - if all the runners score
    '//For PBP Display Code
    Public Missed As Integer = 0

    Public BFCheckPassed As Boolean = False
    Public RemovedPH As Boolean = False
    Public MoundTrouble As Boolean = False
    Public MoundTroubleString As String = ""

    Default Public Property Stat_Tracking(ByVal p1 As Integer) As Double
        Get
            Return _stat_Tracking
        End Get
        Set(ByVal Value As Double)
            _stat_Tracking = Value
        End Set
    End Property

End Class
