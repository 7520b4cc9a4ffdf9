''' <summary>
''' Help topic identifiers, numbered 0 through 8 with no gaps.
''' </summary>
Public Enum eHelp
    Help_Stats = 0
    Help_Contents = 1
    Help_Franchise = 2
    Help_PlayerSel = 3
    Help_Manager = 4
    Help_High = 5
    Help_Leaders = 6
    Help_Main = 7
    Help_Box = 8
End Enum
