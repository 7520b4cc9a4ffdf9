Imports System.IO
Imports PC_Replay_Baseball
Imports Xunit

' The paper headlines: RR_INI_Files.fGetWeekly_INI reads a section of the shipped data\web\RR.xml
' as the daily paper and the weekly ask for it. (The team tracking's RRT.xml holds the same
' sections; its reader, Display_replay_TeamSummary.fGetTeam_INI, cannot load under Mono.)
Public Class HeadlineTests
    Inherits TempFolderTest

    ' Every section Display_Replay_Daily, RR_Weekly and Display_replay_TeamSummary look up.
    Private Shared ReadOnly Sections() As String = {
        "Perfect_H", "Hit0_H", "Hit0C_H", "TP_H", "Cycle_H", "GSWO_H", "Hit_H", "Hit1_H", "RBI_H", "HR_H", "K12_H", "D_H", "T_H",
        "GSWO", "Perfect", "Hit0-Win", "Hit0-Lose", "Hit0Comb-Win", "Hit0Comb-Lose", "Hit1-Win", "Hit1-Lose",
        "Cycle-Win", "Cycle-Lose", "Hit-Win", "Hit-Lose", "RBI-Win", "RBI-Lose", "HR-Win", "HR-Lose", "K-Win", "K-Lose",
        "Double-Win", "Double-Lose", "Triple-Win", "Triple-Lose", "Hit0-Break", "Hit0Comb-Break", "Hit1-Break"}

    <Fact>
    Public Sub EverySectionTheScreensAskForHasAHeadline()
        ' The program joins glPath & "data\web\RR.xml"; here that is one file name in mDir.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "web", "RR.xml"), mDir & "data\web\RR.xml")
        glPath = mDir
        For Each s As String In Sections
            Dim t As String = fGetWeekly_INI(s, New c_HighlightsDB, True)
            Assert.False(String.IsNullOrWhiteSpace(t), s)
            Assert.False(t.StartsWith("["), s)
        Next
        Assert.Equal("*PLAYER FULL NAME* Pitches a Perfect Game", fGetWeekly_INI("Perfect_H", New c_HighlightsDB, True))
    End Sub
End Class
