Partial Module Def_Collections

    ''' <summary>
    ''' Rows of a fielding record (c_Stats2_COL / c_Stats3_COL with 26 rows), as Archive_Fielders
    ''' writes them and the fielding editor, reports and CSV export read them: G (Chances) 4, PO 5,
    ''' A 6, E 7, DP 8, FP 9, GS 10, INN 11, RFg 12, RF9 13, PB 14, TC 15, SB 16, CS 17, PKO 18,
    ''' TC/G 20, and the outs played 25.
    ''' </summary>
    Public Enum Stats2_Field
        UID = 1
        TeamID = 2
        Pos = 3
        Chances = 4
        PO = 5
        Assist = 6
        E = 7
        DP = 8
        FPct = 9
        Start = 10
        GameFielded = 11
        RFg = 12
        RF9 = 13
        BB = 14
        Con = 15
        STL = 16
        CS = 17
        K = 18
        Gems = 19
        TCg = 20
        PosInnings = 25
    End Enum

End Module
