Imports PC_Replay_Baseball
Imports Xunit

' Encyclopedia team pitching totals (Enc_Create.TeamStats.vb), called as Create Encyclopedia calls them.
Public Class EncyclopediaTotalsTests
    <Fact>
    Public Sub TeamWalksPerNineUseTheWalksSlot()
        Dim s(30) As Single
        s(9) = 27 : s(13) = 2 : s(14) = 5   ' 9 innings in thirds, 2 home runs, 5 walks
        EncPitchTTotals(s)
        Assert.Equal(5.0F, s(18), 3)
    End Sub
End Class
