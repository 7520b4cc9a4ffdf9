''' <summary>
''' Several names share a value (45 and 25), so a value cannot tell them apart and ToString may
''' return any one of them.
''' </summary>
Public Enum eStats
    Stats_TB = 45
    Stats_TP = 45
    Stats_TF = 25
    Stats_PB = 45
    Stats_PP = 45
    Stats_PF = 25
    Stats_GL = 65
    ' Indexes of glGame().Radio_Stats (runs, hits, errors of the inning), cleared after a simulated stretch.
    simble = 1
    simsteal = 2
    simpitch = 3
End Enum
