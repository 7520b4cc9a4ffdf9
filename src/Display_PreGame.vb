Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' The pre-game screen (dp_pregame, glData.MainMenu 101): the game just set up and saved, with
''' both lineups and starting pitchers, and the icons to play it, print its scorecard, score it
''' from its box score, write the lineups to a CSV file, or cancel it.
''' </summary>
Module Display_PreGame

    ''' <summary>
    ''' Each call clears dp_pregame first, so showing the screen again never stacks a second border.
    ''' The border then holds, top to bottom, the icon row, the game header and the lineup grid. It
    ''' is attached to the window only at the end, and the busy cursor is released last.
    ''' </summary>
    Public Sub DisplayPreGame()
        glData.MainMenu = 101
        With glSeasonW
            ' A simulcast whose games are all left to the computer comes here from the schedule.
            .dp_menu1.Visibility = Visibility.Collapsed
            .dp_menu7.Visibility = Visibility.Collapsed
            .dp_mnusummary.Visibility = Visibility.Collapsed
            .dp_stadium.Visibility = Visibility.Collapsed
            .dp_pregame.Children.Clear()
            .dp_pregame.Visibility = Visibility.Visible
        End With

        Dim bdr As New Border
        With bdr
            .Background = New SolidColorBrush(Colors.White) With {.Opacity = 0.9}
            .BorderBrush = New SolidColorBrush(glColours.Background)
            .BorderThickness = New Thickness(3)
            .CornerRadius = New CornerRadius(6)
            .Margin = New Thickness(fGetMargin(40))
            .Padding = New Thickness(fGetMargin(10))
            .VerticalAlignment = VerticalAlignment.Top
        End With
        Dim stk As New StackPanel
        bdr.Child = stk

        Dim stkI As New StackPanel
        stkI.Orientation = Orientation.Horizontal
        stkI.HorizontalAlignment = HorizontalAlignment.Center
        ' Icon height is a twentieth of the window height. The Double result is converted on
        ' assignment to Integer, so a 900-pixel window gives 45. The tags 101 to 105 select the
        ' PreGame subs below; Exit (104) is placed after csv (105).
        Dim h As Integer = glSeasonW.ActualHeight / 20
        AddIcon("playball", stkI, h, True, 101)
        AddIcon("print", stkI, h, True, 102)
        AddIcon("score", stkI, h, True, 103)
        AddIcon("csv", stkI, h, True, 105)
        AddIcon("Exit", stkI, h, True, 104)
        stk.Children.Add(stkI)

        Dim gH As New Grid
        SetGrid(gH, 3, 1, glSeasonW.ActualHeight / 30, "1")
        ' The date comes from the schedule entry whose index is the current game's id. The teams
        ' come from the game's own record.
        With glScheduleDB(glGA(glData.RTSGame).id)
            AddGridTB(gH, fGetNameT(glGA(glData.RTSGame).Team(0).id) & " at " & fGetNameT(glGA(glData.RTSGame).Team(1).id), Brushes.Black, 0, 0, "CB", 16)
            AddGridTB(gH, fGetDateG(.Day, .Month, .Year), Brushes.Black, 1, 0, "C", 12)
        End With
        AddGridTB(gH, Trim(glGame(glData.RTSGame).Park.PName(0)) & " " & Trim(glGame(glData.RTSGame).Park.City), Brushes.Black, 2, 0, "C", 12)
        stk.Children.Add(gH)

        'Both lineups side by side
        Dim g As New Grid
        ' Each team's lineup grid spans all 12 rows of its column. Rows 1 to 9 hold the batting
        ' order, row 10 stays empty as a gap, and row 11 holds the starting pitcher.
        SetGrid(g, 12, 2, glSeasonW.ActualHeight / 32, "11")
        For t As Integer = 0 To 1
            Dim gT As New Grid
            gT.Margin = New Thickness(fGetMargin(10), 0, fGetMargin(10), 0)
            SetGrid(gT, 12, 4, glSeasonW.ActualHeight / 32, "1621")
            Grid.SetColumn(gT, t)
            Grid.SetRowSpan(gT, 12)
            g.Children.Add(gT)
            AddGridTB(gT, fGetNameTShort(glGA(glData.RTSGame).Team(t).id), Brushes.Black, 0, 0, "LB", 14, 1, 4)
            For i As Integer = 1 To 9
                ' Three lookups lead to each batter. Lineup(i) indexes the game's BatStats, bs.id
                ' indexes the game roster, and r.ID indexes glBattersDB for the season average.
                Dim bs As c_BatStats = glGA(glData.RTSGame).Team(t).BatStats(glGame(glData.RTSGame).Team(t).Lineup(i))
                Dim r As c_BattersG = glGame(glData.RTSGame).glTeam(t).BatRoster(bs.id)
                AddGridTB(gT, Format(i, ""), Brushes.Black, i, 0, "C", 12)
                AddGridTB(gT, Trim(r.cName) & " " & Trim(r.sName), Brushes.Black, i, 1, "L", 12)
                AddGridTB(gT, fGetFieldPosShort(bs.Field.POS, True), Brushes.Black, i, 2, "C", 12)
                AddGridTB(gT, Format(fGetBatAvgT(glBattersDB(r.ID).Stats), "#.000"), Brushes.Black, i, 3, "R", 12)
            Next
            Dim p As c_PitchersG = fGetPitcher(t)
            AddGridTB(gT, "P", Brushes.Black, 11, 0, "CB", 12)
            AddGridTB(gT, Trim(p.cName) & " " & Trim(p.sName), Brushes.Black, 11, 1, "LB", 12)
            ' Throws is clamped into 1 to 2 before picking a letter. 1 gives "R" and 2 gives "L";
            ' 0 shows "R" and 3 shows "L" rather than failing.
            AddGridTB(gT, Mid("RL", Math.Max(1, Math.Min(2, p.Throws)), 1), Brushes.Black, 11, 2, "C", 12)
            AddGridTB(gT, Format(fGetERAT(glPitchersDB(p.id).Stats), "#0.00"), Brushes.Black, 11, 3, "R", 12)
        Next
        stk.Children.Add(g)

        glSeasonW.dp_pregame.Children.Add(bdr)
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>Icon 101: to the game screen.</summary>
    Public Sub PreGameStart()
        ' The pre-game panel is hidden before the stadium loads so it does not cover the game
        ' screen.
        glSeasonW.dp_pregame.Visibility = Visibility.Collapsed
        LoadStadium()
    End Sub

    ''' <summary>Icon 102: prints the scorecard to score the game by hand.</summary>
    Public Sub PreGamePrint()
        QueryPrintScorecard(False, False)
    End Sub

    ''' <summary>Icon 103: the game is scored later from its box score (Game_Score).</summary>
    Public Sub PreGameScore()
        glSeasonW.dp_pregame.Visibility = Visibility.Collapsed
        Game_Score.ShowScoreGame()
    End Sub

    ''' <summary>
    ''' Icon 105: writes both lineups and starting pitchers to CSV\year\gameid_Lineups.csv.
    ''' </summary>
    Public Sub PreGameCSV()
        ' The CSV folder is created before its year subfolder inside it.
        CreateDir(glUserPath & "CSV")
        CreateDir(glUserPath & "CSV\" & Trim(glYear))
        ' The game id is padded to four digits, so game 7 writes to "0007_Lineups.csv" in the year
        ' folder.
        Dim sFile As String = glUserPath & "CSV\" & Trim(glYear) & "\" & Right("0000" & Format(glGA(glData.RTSGame).id, ""), 4) & "_Lineups.csv"
        ' False overwrites any earlier lineup file for this game instead of appending to it.
        Using sw As New StreamWriter(sFile, False)
            ' Every row keeps the same seven columns as this header.
            sw.WriteLine("Team,Slot,UID,Name,Pos,Bats,Throws")
            For t As Integer = 0 To 1
                Dim sTeam As String = fGetSNameT(glGA(glData.RTSGame).Team(t).id, False)
                For i As Integer = 1 To 9
                    Dim bs As c_BatStats = glGA(glData.RTSGame).Team(t).BatStats(glGame(glData.RTSGame).Team(t).Lineup(i))
                    Dim r As c_BattersG = glGame(glData.RTSGame).glTeam(t).BatRoster(bs.id)
                    ' Batter rows leave Throws empty through the trailing comma. Bats is clamped
                    ' into 1 to 3, giving "R", "L" or "B".
                    sw.WriteLine(sTeam & "," & Format(i, "") & "," & Trim(r.UIDS) & "," & Trim(r.cName) & " " & Trim(r.sName) & "," & fGetFieldPosShort(bs.Field.POS, True) & "," & Mid("RLB", Math.Max(1, Math.Min(3, r.Bats)), 1) & ",")
                Next
                Dim p As c_PitchersG = fGetPitcher(t)
                ' The starter's row uses "SP" as its slot and "P" as its position. It leaves Bats
                ' empty and fills Throws with the same clamp as the screen.
                sw.WriteLine(sTeam & ",SP," & Trim(p.UIDS) & "," & Trim(p.cName) & " " & Trim(p.sName) & ",P,," & Mid("RL", Math.Max(1, Math.Min(2, p.Throws)), 1))
            Next
        End Using
        RooMessage("CSV Output", "Lineups written to " & sFile)
    End Sub

    ''' <summary>
    ''' Icon 104: cancels the game (and a simulcast's other games): their saves are removed and the
    ''' schedule shown.
    ''' </summary>
    Public Sub PreGameexit()
        ' glData.RTSGame is the loop counter itself, so each game in glGA is the current game in
        ' turn while KillGame runs.
        For glData.RTSGame = 0 To glGA.Count - 1
            KillGame()
        Next
        ' Both game lists are emptied only after every game has been killed, since the loop
        ' indexes into them.
        glGA.Clear()
        glGame.Clear()
        ' The loop leaves RTSGame equal to the old count, so it is reset to the first slot.
        glData.RTSGame = 0
        ' A simulcast in progress is replaced by a fresh record, and the schedule tabs are redrawn
        ' to match.
        If glRTS.InProgress Then
            glRTS = New c_RTSDB
            AddAPButtons()
        End If
        glSeasonW.dp_pregame.Visibility = Visibility.Collapsed
        ShowMainMenu(1)
    End Sub

End Module
