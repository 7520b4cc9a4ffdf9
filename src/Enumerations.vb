''' <summary>
''' Named indexes and codes shared by the engine, the archive routines and the screens. Where a
''' value is an index into a stored array, it is the index that the writing routine uses.
''' </summary>
Module Enumerations

    ' Button type codes of Display_Buttons.AddButton.
    Public Const PoolDeleteOK As Integer = 83
    Public Const PoolDeleteCancel As Integer = 84
    Public Const STDeleteOK As Integer = 86
    Public Const STDeleteCancel As Integer = 87

    ' Check-box states of the radio and commercial options, which c_UserOptions keeps as Boolean.
    Public Const vbChecked As Boolean = True
    Public Const vbUnchecked As Boolean = False

    ''' <summary>
    ''' Columns of a glLogB / glLogP game row, as Archive_Batters.SaveBatLog and
    ''' Archive_Pitchers.SavePitchLog write them.
    ''' </summary>
    Public Enum C_LOG
        Sched = 1
        BatID = 2
        PitchID = 2
        PitchReversed = 5
        Starter = 6
        PAB = 25
        BatPos = 29
        Home = 53
    End Enum

    ''' <summary>
    ''' Rows of a batter's season record (glPStatsB), as Archive_Batters.AddBatGameStat adds them.
    ''' </summary>
    Public Enum StatB_G
        Game = 3
        ab = 4
        H = 6
        HR = 9
        sB = 11
        bB = 13
        TB = 18
        SF = 20
        HPB = 22
    End Enum

    ''' <summary>
    ''' First index of c_BatStats.Hits / c_PitchStats.Hits: 0 all hits, 2 doubles, 3 triples, 4
    ''' home runs.
    ''' </summary>
    Public Enum Stats
        BattingHits = 0
        BattingDoubles = 2
        BattingTriples = 3
        BattingHomerun = 4
        PitchHit = 0
    End Enum

    ''' <summary>
    ''' Rows 1 and 2 of a per-team batting or pitching record (glPTStatsB, glPTStatsP): UID and team.
    ''' </summary>
    Public Enum PT
        ID = 1
        Team = 2
    End Enum

    ''' <summary>
    ''' Rows of a career fielding record (glPStatsF), see Def_Collections.Stats2_Field.
    ''' </summary>
    Public Enum Def_PStats
        PID = 1
        FPos = 3
    End Enum

    ''' <summary>
    ''' Rows of a per-team fielding record (glPTStatsF), see Def_Collections.Stats2_Field.
    ''' </summary>
    Public Enum Def_PTStats
        PID = 1
        BB_TID = 2
        FPos = 3
    End Enum

    ''' <summary>
    ''' Batter Real_T / Real_S slots as the season loaders fill them: 2 AB, 18 PA, 19 AVG, 20 OBP,
    ''' 21 SLG; Real_T(38) = 1 means the totals are to be used.
    ''' </summary>
    Public Enum GT
        AB = 2
        PA = 18
        BA = 19
        OBP = 20
        SLG = 21
        UseTotal = 38
    End Enum

    Public Enum KeyStats
        S_AVG = 19
    End Enum

    ''' <summary>
    ''' Batter Real_S slot 17, grounded into double plays.
    ''' </summary>
    Public Enum SKill
        GndFly = 17
    End Enum

    ''' <summary>
    ''' Pitcher Real_T / Real_S slots; 8 is innings pitched counted in outs.
    ''' </summary>
    Public Class SR
        Public Enum Real_T
            IP = 8
        End Enum
    End Class

    ''' <summary>
    ''' Slots of a glSplitStats row: 36 holds the first team a player's stats were earned for, 37
    ''' the second (0 when he played for one team only).
    ''' </summary>
    Public Enum iData
        PlrStatsTeam = 36
        PlrStatsPlayed = 37
    End Enum

    ''' <summary>
    ''' Throwing / batting hand as c_PitchRoster.Throws and fGetPitcherHand_New return it.
    ''' </summary>
    Public Enum eHand
        Left = 1
        Right = 2
    End Enum

    ''' <summary>
    ''' Batting hand as fGetBatterHand returns it.
    ''' </summary>
    Public Enum eBatterHand
        Left = 1
    End Enum

    ''' <summary>
    ''' glEncData.StatCat values, the screens of Display_Enc_Stats.ReShowStats.
    ''' </summary>
    Public Enum eStatCat
        PlayerCareerBatting = 1
        PlayerCareerPitching = 2
        PlayerSeasonBatting = 4
        PlayerSeasonPitching = 5
    End Enum

    ''' <summary>
    ''' Sections of Display_Enc_BookCover.HideShowEnc: 6 the statistics lists, 7 the franchise page.
    ''' </summary>
    Public Enum eBookCover
        FranchiseTeamsHideCover = 6
        FranchiseTeamsShowCover = 7
    End Enum

    ''' <summary>
    ''' c_ScheduleDB.type; 2 is a game that counts for the championship standings.
    ''' </summary>
    Public Enum e_GameType
        Champ = 2
    End Enum

    ''' <summary>
    ''' glSub.Showing: the tabs of the substitution panel (Display_Subs.SetFullSubStack) and the
    ''' pinch runner panel.
    ''' </summary>
    Public Enum enumSubs
        Bullpen = 1
        SubBullpen = 2
        PH = 3
        FieldSub = 4
        PR = 5
    End Enum

    ''' <summary>
    ''' Fielding position numbers of glSub.Field (1 pitcher ... 10 DH, 0 none).
    ''' </summary>
    Public Enum enumPositions
        None = 0
        Pitcher = 1
    End Enum

    ''' <summary>
    ''' c_PBP.Result codes (Engine_GetScoring.fGetScoring_Short).
    ''' </summary>
    Public Enum PBPType
        GO = 6
        E = 11
    End Enum

    Public Enum Results_Constants
        GB = 6
        HBP = 14
    End Enum

    ''' <summary>
    ''' c_PBP.BaseResult codes: 1 to 4 out at a base, 5 to 8 safe at a base.
    ''' </summary>
    Public Enum Base_Constants
        GBOut = 1
    End Enum

    ''' <summary>
    ''' Fielders taking the throw on a ground out: the first baseman, or the pitcher covering when
    ''' the first baseman fielded the ball.
    ''' </summary>
    Public Enum Fielder_Constants
        DP = 1
        GB = 3
    End Enum

    ''' <summary>
    ''' pitch.NeedReRoll codes (Display_ReRoll.DisplayReRoll); 2 is the error roll.
    ''' </summary>
    Public Enum Re_RollConstant
        ReRollError = 2
    End Enum

    ''' <summary>
    ''' c_GA.Called: 0 for a game played to its end, otherwise the inning it was called in.
    ''' </summary>
    Public Enum BaseBall_Game_Called
        NotCalled = 0
    End Enum

End Module
