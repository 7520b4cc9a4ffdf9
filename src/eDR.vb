''' <summary>
''' Numbers the roll categories named DR_, which cover main, error, fielder, re-roll, rare, steal,
''' bunt, home-run and column-five cases. Values run from 1 to 48 with 16 left unused, so code that
''' stores or loops over these numbers cannot treat them as a gap-free range.
''' </summary>
Public Enum eDR
    DR_Main = 1
    DR_Error = 2
    DR_Fielder = 3 ' Main Fielder Position
    DR_ReRoll1 = 4
    DR_ReRoll2 = 5
    DR_BallPark = 6
    DR_Rare_Initial = 7
    DR_Rare_ReRoll = 8
    DR_NewB = 9
    DR_NewI = 10
    DR_Option = 11
    DR_PHCD = 12
    DR_Steal_Star = 13
    DR_Steal_Plus = 14
    DR_SBError = 15
    DR_Steal_Action = 17
    DR_POError = 18
    DR_Steal_PO = 19
    DR_ReRoll_Col5 = 20
    DR_Rare_BPE = 21
    DR_TBC = 22
    DR_ReRoll_Col4 = 23
    DR_ReRoll_Col3 = 24
    DR_Double_Higher = 25
    DR_Other = 26
    DR_TBCError = 27
    DR_Error6 = 28
    DR_Steal = 29
    DR_Jump = 30
    DR_ManualJump = 31
    DR_ManualPO = 32
    DR_Steal_StarPHCD = 33
    DR_Steal_PlusPHCD = 34
    DR_TBCReRoll = 35
    DR_BuntUmp = 36
    DR_HR = 37
    DR_BuntFielder = 38
    DR_BuntResult = 39
    DR_Rare_Initial2 = 40
    DR_Continue = 41
    DR_Col5PB = 42
    DR_Col5PO = 43
    DR_Col5WP = 44
    DR_Col54650 = 45
    DR_Col5Balk = 46
    DR_Steal_BK = 47
    DR_Col5_POE = 48

End Enum
