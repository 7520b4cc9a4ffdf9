''' <summary>
''' Highlight kinds grouped in separate numeric ranges: 1 to 10 for batting feats, 21 to 26 for
''' pitching, 31 to 36 for fielding and base running, and 51 to 65 for counted thresholds carried in
''' each name.
''' </summary>
Public Enum eHighlights
    Hit5 = 1 ' 5 Hits
    Double3 = 2
    Triple2 = 3
    HR3 = 4
    RBI6 = 5
    Cycle = 6 ' Cycle
    HRMulti = 7 ' 2HR
    HitStreak = 8
    GrandSlam = 9 ' GrandSlam
    GrandSlamWO = 10 ' GrandSlamWO
    Perfect = 21 ' Pitch
    Hitter0 = 22 ' Hitter
    Hitter1 = 23
    CGShutout = 24
    Strikeout12 = 25
    Strikeout10 = 26
    TriplePlay = 31 ' Fielder
    Error3 = 32
    Assist3 = 33
    DP5 = 34
    CS3 = 35
    SB5 = 36
    XI = 51 ' 12 XI
    R1_15 = 52
    R2_25 = 53
    H1_20 = 54
    H2_35 = 55
    E1_5 = 56
    E2_6 = 57
    SB1_5 = 58
    SB2_6 = 59
    CS1_3 = 60
    CS2_4 = 61
    HR1_6 = 62
    HR2_8 = 63
    AB_45 = 64
    GS_2 = 65
End Enum
