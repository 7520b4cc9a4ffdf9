''' <summary>
''' Integer codes for rare auto-pitch results, in two groups starting at 1 and 100.
''' </summary>
Public Enum eAutoPitch
    RareAP1 = 1
    RareAP2 = 2
    Rare0004 = 100
    Rare0008 = 101
    Rare00010 = 102
End Enum
