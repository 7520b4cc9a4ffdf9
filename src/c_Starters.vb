''' <summary>
''' Two-slot arrays plus two 10-by-2 tables, indexes 0 to 9 by 0 to 1.
''' </summary>
<System.Serializable()> _
Friend Class c_Starters

    Public Pitcher(1) As Integer
    Public PitcherSlot(1) As Integer
    Public Field(9, 1) As Integer
    Public Lineup(9, 1) As Integer

End Class
