''' <summary>
''' Option codes that mostly run from 1 to 32 with 9 skipped. A few sit apart: 77 and 78 as the
''' generic and alternate runner-batter forms, plus 88, 700, 701 and 1000. Values therefore cannot
''' serve as a dense index.
''' </summary>
Public Enum eOption
    TBC = 1
    TurnSingle = 2
    LetBallDrop = 3
    PitchersChoice = 4
    Col4ReRoll = 5
    FieldersChoice = 6
    RunnerBatter = 7 ' Original
    RunnerBatter77 = 77 ' Generic
    RunnerBatter78 = 78 ' Alternate
    ScoreFrom1st = 8
    ScoreFrom2nd = 10
    BatterDouble = 11
    HRForce15 = 12
    HRForce22 = 13
    BuntLead = 14
    RPCutoff = 15
    BatterOrHome = 16
    HoldorHome = 17
    ThrowHome = 18
    WPTo3rd = 19
    FoulOrSF = 20
    TagUp = 21
    TryOnWP = 22
    RPManagerSqueeze = 23
    RPManagerStealHome = 24
    RPManagerDoubleSteal = 25
    RPDoubleSteal = 26
    RPManagerSacrifice = 27
    RareBouncer101 = 28
    BreakForSecond = 29
    StealOrHold111 = 30
    RPSACOrFoul = 31
    RareTag111 = 32 ' New 111
    Col4DP = 88
    Steal13 = 700
    Steal12 = 701
    Col3ReRoll = 1000
End Enum
