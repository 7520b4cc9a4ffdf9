''' <summary>
''' Numbers the two chart choices, TBC and BuntUmp, starting at 1.
''' </summary>
Public Enum eCharts
    TBC = 1
    BuntUmp = 2
End Enum
