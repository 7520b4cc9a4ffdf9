Imports PC_Replay_Baseball
Imports Xunit

' The rules the statistics screens, the closer tools and the schedule rest on
' (Library_Baseball.vb), called as the program calls them.
Public Class StatisticsTests
    <Fact>
    Public Sub BattingAverageOnBaseAndSluggingUseTheStoredColumns()
        Dim s As New c_BatStatsPlayerDB
        ' Slugging is 30 + 5 + 2×2 + 3×4 = 51 over 100; on base is 30 + 10 + 2 = 42 over 100 + 10
        ' + 2 + 3 = 115.
        s.Real_T(2) = 100 : s.Real_T(4) = 30 : s.Real_T(5) = 5 : s.Real_T(6) = 2 : s.Real_T(7) = 4
        s.Real_T(11) = 10 : s.Real_T(14) = 2 : s.Real_T(16) = 3
        Assert.Equal(0.3F, fGetBatAvgT(s), 3)
        Assert.Equal(42.0F / 115.0F, fGetBatOBPT(s), 4)
        Assert.Equal(51.0F / 100.0F, fGetBatSlgT(s), 4)
    End Sub

    <Fact>
    Public Sub NoAtBatsOrInningsGiveZeroNotAnError()
        ' Each ratio with a zero denominator is expected to give 0 rather than NaN or an
        ' exception.
        Assert.Equal(0.0F, fGetBatAvgT(New c_BatStatsPlayerDB))
        Assert.Equal(0.0F, fGetBatOBPT(New c_BatStatsPlayerDB))
        Assert.Equal(0.0F, fGetERAT(New c_PitchStatsPlayerDB))
        Assert.Equal(0.0F, fGetWHIPT(New c_PitchStatsPlayerDB))
    End Sub

    <Fact>
    Public Sub InningsAreStoredInThirds()
        Dim p As New c_PitchStatsPlayerDB
        ' 180 thirds are 60 innings, so 20 × 9 / 60 = 3.0 and (50 + 10) / 60 = 1.0.
        p.Real_T(8) = 180 : p.Real_T(10) = 20 : p.Real_T(12) = 50 : p.Real_T(9) = 10
        Assert.Equal(3.0F, fGetERAT(p), 3)
        Assert.Equal(1.0F, fGetWHIPT(p), 3)
    End Sub
End Class

Public Class CloserUsageTests
    ''' <summary>
    ''' The string is read as blocks of six digits, here 001040 and 100162, each a first and a last
    ''' game. Games 1 to 40 and 100 to 162 therefore match and game 41 does not, while an empty
    ''' string matches no game.
    ''' </summary>
    <Theory>
    <InlineData("001040100162", 1, True)>
    <InlineData("001040100162", 41, False)>
    <InlineData("001040100162", 162, True)>
    <InlineData("", 5, False)>
    Public Sub GameRangesAreInclusiveBlocksOfSix(sCL As String, iGame As Integer, bCloser As Boolean)
        Assert.Equal(bCloser, fIsCloserForThisGame(sCL, iGame))
    End Sub
End Class

Public Class CalendarTests
    <Fact>
    Public Sub DayNumberCountsFromFirstOfJanuary()
        ' 31 + 28 + 15 = 74, so no leap day is counted, and a month past 12 gives 0.
        Assert.Equal(1, fGetDayNumber(1, 1))
        Assert.Equal(74, fGetDayNumber(15, 3))
        Assert.Equal(365, fGetDayNumber(31, 12))
        Assert.Equal(0, fGetDayNumber(1, 13))
    End Sub

    <Fact>
    Public Sub WeekdayRunsFromSunday()
        ' Sunday counts as 1, so Wednesday is 4.
        Assert.Equal(4, fGetDay(1, 4, 2026))   ' 1 April 2026 is a Wednesday
        Assert.Equal(1, fGetDay(4, 10, 1953))  ' 4 October 1953 is a Sunday
    End Sub
End Class
