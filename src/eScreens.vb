''' <summary>
''' Screen identifiers, 0 through 15 with no gaps, so a value can index a 16-entry array directly.
''' </summary>
Public Enum eScreens
    Screen_Main = 0
    Screen_Index = 1
    Screen_New = 2
    Screen_Create = 3
    Screen_Player = 4
    Screen_PlayerDetail = 5
    Screen_Stats = 6
    Screen_FranchiseDetail = 7
    Screen_Leaders = 8
    Screen_Manager = 9 ' Changed with Auto Standings
    Screen_ManagerDetail = 10 ' Changed with Auto Standings
    Screen_Highlights = 11
    Screen_Box = 12
    Screen_FranchiseRecord = 13
    Screen_FranchiseYBY = 14
    Screen_Awards = 15
End Enum
