Imports System.Collections.ObjectModel

''' <summary>
''' Whole in-game state. Subbing, Dice, Internet, Steal, AutoOptions, AutoOptionsOld and FieldSwap
''' are created with each new instance. pitch, Starters, Park and ThisPBP stay Nothing until
''' assigned.
''' </summary>
<System.Serializable()> _
Friend Class c_Game
    Public CanUndo As Boolean = False
    Public ForceIBB As String = ""      '// Visitor or Home for team forcing
    Public ForceBunt As Boolean = False
    Public RunScores As Boolean = False '// Used to display one run is a false run scored
    Public BuntDown As Boolean = False          '// Used for new Quote for who BUNTed
    Public InnOver As Boolean = False
    Public CanAIUndo As Boolean
    Public CanOverRide As Boolean
    Public AIPitch As Boolean = False
    Public AIBat As Boolean = False
    Public BatterER As Boolean      '// Used for NL Game to stop any error and hit at the same time
    Public TeamCloser(1) As Integer    '// Has to be 1 for Home or visitor 0 = none
    Public SetupPitcher(1) As Integer  '// Has to be 1 for Home or visitor 0 = none

    Public DiceCount As Integer         '// For the Row's Animation
    Public AutoPitch As Integer

    Public FielderDieS As String

    ''' <summary>
    ''' BatOptions holds seven flags, index 0 to 6.
    ''' </summary>
    Public BatOptions(6) As Boolean

    ''' <summary>
    ''' FieldSwap is created empty for each instance.
    ''' </summary>
    Public FieldSwap As Collection(Of Def_Collections.c_Stats1_COL) = New Collection(Of Def_Collections.c_Stats1_COL)

    Public Subbing As New c_Subbing
    Public QuickSubBatPos As Integer
    Public QuickSubID As Integer
    Public QuickSubType As Integer
    Public BlockHR As Boolean
    Public EndOfPitch As Boolean    '// Check to see when to run New Batter Code for Bat 1 or 2
    Public Stealing As Boolean
    Public AutoContinue As Boolean
    Public AutoContinueStop As Boolean

    Public Advanced As Boolean
    Public AdvancedE As Boolean

    Public ReRoll_Col5 As Boolean
    Public ReRoll_Col4 As Boolean
    Public ReRoll_Col3 As Boolean
    Public ReRoll_Blue As Integer

    Public Dice As New c_Dice

    Public pitch As c_Pitch

    Public GSet As Boolean
    Public Starters As c_Starters

    Public Input As Boolean
    Public VC As Integer
    ''' <summary>
    ''' glTeam(1) holds two entries but Team(2) holds three. Both arrays start filled with Nothing.
    ''' </summary>
    Public glTeam(1) As c_glTeam
    Public Team(2) As c_GameTeam

    Public Internet As New c_GameInternet
    Public Park As c_BallParkDB

    Public NoCol2Display As Boolean

    Public Steal As New c_Steal

    Public BlockAI As Boolean   '// Used to block AI from continuing to run
    ''' <summary>
    ''' Mode, SitDownPitcher and PHForPitcher hold two entries each.
    ''' </summary>
    Public Mode(1) As Integer
    Public InnUnEarned As Boolean
    Public MissedOut As Integer
    Public MissedOutTot As Integer
    ''' <summary>
    ''' Earned_New and Earned_P hold four entries each, index 0 to 3, the same bound as Bases.
    ''' </summary>
    Public Earned_New(3) As Integer
    Public Earned_P(3) As Integer
    Public NoAnimate As Boolean
    Public Wind As Integer
    Public PickoffOver As Boolean
    Public CalledDoubles As Boolean

    ''' <summary>
    ''' Top3 has bounds 3, 1 and 2, which gives 4 x 2 x 3 = 24 entries.
    ''' </summary>
    Public Top3(3, 1, 2) As Single

    Public Radio_Stats(3) As Integer

    Public ReRollString_New As String
    Public Action_Line As Integer
    Public ChartBookBefore As String
    Public ChartBookAfter As String
    Public InheritedBatter As Integer

    Public SmallStrikeZone As Boolean
    Public LargeStrikeZone As Boolean
    Public HitWarning As Boolean    '// Making sure to write when they will be due up

    Public ReliefPitcherOption As Integer   'To see whether to choose between relief pitchers
    Public ForceInn As Integer
    Public ForceTeam As Integer
    Public ForceAuto As Integer

    Public BaseRunnerThisInnings As Boolean     '// Used for Win Probability

    '//Used to check if going to NFS and to see when to show Pitcher as down
    Public BasesPitcher(3) As Integer

    Public Bases(3) As Integer    '//Current home 7 - 1 index - doesn't reflect steals/sB, just current bases
    Public SillySecond As Boolean = False
    Public BasesEarned(3) As Integer   '//Current home 3 - 1 index - doesn't reflect steals/sB, just current bases

    Public OldBases(3) As Integer 'Current home 3 - 1 index - doesn't reflect steals/sB, just FORMER bases quote

    Public Outs As Integer
    Public Bat As Integer   '// To state who is currently batting
    Public Auto As Boolean  '// Is there any AI involved, saying that Auto option exists
    '//Stores all the Auto options on the Advanced Options Tab
    Public AutoOptions As New c_AutoOptions
    ''' <summary>
    ''' AutoOptionsOld is a separate instance from AutoOptions. Changing one leaves the other
    ''' untouched until one reference is assigned to the other.
    ''' </summary>
    Public AutoOptionsOld As New c_AutoOptions
    Public AutoIBBHRBunt As Integer
    Public HoldRunners As Integer
    Public ThisPBP As c_PBP
    Public NoAssist As Boolean
    Public CountAB As Integer
    Public Balls2 As Boolean
    Public SetBalls2 As Boolean
    Public SitDownPitcher(1) As Boolean
    Public PHForPitcher(1) As Boolean
    Public ERBase As String
    Public ERBaseRunner As String
    Public ERPitcher As String

    Public UnEarned As Boolean
    Public Needed As Integer
    Public Strike2 As Boolean 'Used for Small Strike Zone
End Class
