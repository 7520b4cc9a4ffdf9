' Redraws the game screen in its finished state: it clears the dice and pitch markers, refreshes
' the scoreboard and both lineups, and shows the batting side's batter card and the opposing
' pitcher's card. It then clears the field, resets the field icons and calls the final display
' last.
Imports System.Windows.Controls

Module Display_Finish

    Public Sub DisplayFinish()

        Game_Control.ClearDice()
        Game_Control.ClearPitchDown()

        Display_Scoreboard.DisplayScoreboard()
        Display_Lineup.DisplayLineup(0, False)
        Display_Lineup.DisplayLineup(1, False)

        Dim bat As Integer = 1
        Dim btr As Integer = Library_Baseball.fGetBatter(glGame(glData.RTSGame).Bat).ID
        Dim due As Boolean = False
        Dim c As Border = Nothing
        Dim btrCD As c_BattersDB = Nothing
        Dim btrTM As c_TeamsDB = Nothing
        m_ShowCards.ShowBatCard(bat, btr, due, c, btrCD, btrTM)

        bat = 1
        ' Teams are indexed 0 and 1, so 1 - Bat is the fielding side, and its pitcher card is the
        ' one shown.
        Dim pit As Integer = Library_Baseball.fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id
        Dim TN As String = Engine_Stuff.fGetTiredNote()
        c = Nothing
        Dim p As c_PitchersDB = Nothing
        Display_CardPitch.ShowPitchCard(bat, pit, TN, c, p, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)

        Display_Field.ClearFieldChildren(False, False)
        Game_Control.SetFieldIcons()

        Display_Final.DisplayFinal(False)

    End Sub

End Module
