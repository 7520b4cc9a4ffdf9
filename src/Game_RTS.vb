' Runs a simulcast of the games scheduled for the current day. SetupRTS picks the games into
' glRTS, whose parallel lists (Games, GamesAuto, SetUp, Started, Delay, Paused) hold a placeholder
' at index 0 so that rows run from 1. It orders them with SortRTS and shows an option grid through
' ShowRTS. Clicks on the grid go to RTS_Setup_Click, which edits one list entry and redraws;
' RTS_Click either closes the grid or calls StartRTS. Row x always maps to game slot x - 1 in
' glGame and glGA, which StartRTS, ResumeRTS and FinishRTS rely on.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Game_RTS
    Public Sub SetupRTS()
        glRTS = New c_RTSDB
        glRTS.Games.Add(0)
        glRTS.GamesAuto.Add(False)
        glRTS.SetUp.Add(False)
        glRTS.Started.Add(0)
        glRTS.Delay.Add(0)
        glRTS.Paused.Add(0)

        Dim Day As Integer = glMiscDB.dScheduleCurrent.Day
        Dim Month As Integer = glMiscDB.dScheduleCurrent.Month

        ' The scan starts at entry 1 and stops at the first entry dated after today, so it depends
        ' on the schedule being in date order. A game qualifies when it falls on today, is not
        ' archived and is not in progress.
        For x As Integer = 1 To glScheduleDB.Count - 1
            If glScheduleDB.Item(x).Month > Month Then Exit For
            If glScheduleDB.Item(x).Month = Month Then
                If glScheduleDB.Item(x).Day > Day Then Exit For
            End If
            If glScheduleDB.Item(x).Month = Month Then
                If glScheduleDB.Item(x).Day = Day Then
                    If Not glScheduleDB.Item(x).Archived Then
                        If Not glScheduleDB.Item(x).inProgress Then


                            ' A game is skipped when its Team(0) matches the Team(0) of a game
                            ' already picked, so no team fills that side twice.
                            Dim Good As Boolean = True
                            For y As Integer = 1 To glRTS.NoGames
                                If glScheduleDB.Item(x).Team(0) = glScheduleDB.Item(glRTS.Games.Item(y)).Team(0) Then
                                    Good = False
                                    Exit For
                                End If
                            Next
                            If Good = True Then
                                glRTS.NoGames += 1
                                glRTS.Games.Add(x)
                                glRTS.GamesAuto.Add(True)
                                glRTS.SetUp.Add(False)
                                glRTS.Started.Add(0)
                                glRTS.Paused.Add(0)
                                ' Night games start with delay 9, which shows as the 9 box ticked;
                                ' day games start at 0, with no delay box ticked.
                                If glScheduleDB.Item(x).Night = True Then
                                    glRTS.Delay.Add(9)
                                Else
                                    glRTS.Delay.Add(0)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' With nothing playable today no grid is shown, and glRTS keeps only its placeholder row.
        If glRTS.NoGames = 0 Then Exit Sub

        ' Sorting has to come before the GamesAuto pass below, because SortRTS swaps only Games
        ' and Delay. Up to this point every other list holds the same value on each row, so the
        ' swap cannot misalign them.
        SortRTS()

        ' Unless RealLU is on, a game with either team marked ControlNew is set to manual, so
        ' StartRTS stops on it for a full setup.
        If glSeasonOptions.RealLU = False Then
            For x As Integer = 1 To glRTS.NoGames
                If glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x)).Team(0)).ControlNew = True Or glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x)).Team(1)).ControlNew = True Then
                    glRTS.GamesAuto.Item(x) = False
                End If
            Next
        End If
        ' The first row after sorting is the default start game; StartGame stores a schedule
        ' index, not a row number.
        glRTS.StartGame = glRTS.Games.Item(1)

        ShowRTS()

    End Sub
    ''' <summary>
    ''' Bubble sort over rows 1 to NoGames, repeated until a full pass makes no swap. The first key
    ''' is the conference the two teams share, then Delay, then the trimmed Team(1) name compared as
    ''' text. Example: two games inside conference 1 with delays 9 and 0 end up with the delay 0
    ''' game first.
    ''' </summary>
    Public Sub SortRTS()
        Dim Done As Boolean = False
        Do
            Done = True
            For x As Integer = 1 To glRTS.NoGames - 1
                ' 3 is the key for a game between different conferences, so it sorts after any
                ' game whose shared conference value is below 3.
                Dim Conf As Integer = 3
                Dim ConfX As Integer = 3
                Dim Swap As Boolean = False
                If glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x)).Team(0)).Conf = glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x)).Team(1)).Conf Then Conf = glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x)).Team(0)).Conf
                If glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x + 1)).Team(0)).Conf = glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x + 1)).Team(1)).Conf Then ConfX = glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x + 1)).Team(0)).Conf
                If Conf > ConfX Then Swap = True
                If Conf = ConfX Then
                    If glRTS.Delay.Item(x) > glRTS.Delay.Item(x + 1) Then Swap = True
                    If glRTS.Delay.Item(x) = glRTS.Delay.Item(x + 1) Then
                        If Trim(glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x)).Team(1)).Name) > Trim(glTeamsDB.Item(glScheduleDB.Item(glRTS.Games.Item(x + 1)).Team(1)).Name) Then Swap = True
                    End If
                End If
                If Swap = True Then
                    Dim y As Integer = glRTS.Games.Item(x)
                    glRTS.Games.Item(x) = glRTS.Games.Item(x + 1)
                    glRTS.Games.Item(x + 1) = y
                    y = glRTS.Delay.Item(x)
                    glRTS.Delay.Item(x) = glRTS.Delay.Item(x + 1)
                    glRTS.Delay.Item(x + 1) = y
                    Done = False
                End If
            Next
        Loop Until Done = True
    End Sub

    ''' <summary>
    ''' Rebuilds the whole grid from glRTS on each call, so list changes show only after another
    ''' call. Rows 0 and 1 hold headers, and rows 2 to NoGames + 1 hold one game each. They are
    ''' followed by a spacer, the button row and a last spacer, hence NoGames + 5 rows.
    ''' </summary>
    Public Sub ShowRTS()

        Dim Brush1 As Brush = Brushes.Black

        With glSeasonW

            .sv_schedule.Visibility = Visibility.Collapsed
            .sv_replaydaily.Visibility = Visibility.Collapsed

            With .g_RTS
                .Width = glSeasonW.ActualWidth / 2
                .Background = Brushes.Transparent
                ' The graphical schedule puts a translucent black backing behind the grid, so the
                ' text switches to white.
                If glUserOptions.GraphicalSchedule = True Then
                    .Background = New Windows.Media.SolidColorBrush(Colors.Black)
                    .Background.Opacity = 0.8
                    Brush1 = Brushes.White
                End If
                .Children.Clear()
                .RowDefinitions.Clear()
                .ColumnDefinitions.Clear()

                For x As Integer = 0 To glRTS.NoGames + 4
                    .RowDefinitions.Add(New RowDefinition)
                Next

                Dim C1 As ColumnDefinition
                ' Column 0 is a margin, column 1 holds the matchup, column 2 has zero width, and
                ' columns 3 to 7 hold the Auto, Start and three delay toggles.
                For x As Integer = 0 To 7
                    C1 = New ColumnDefinition
                    Select Case x
                        Case 0 : C1.Width = New GridLength(1, GridUnitType.Star)
                        Case 1 : C1.Width = New GridLength(8, GridUnitType.Star)
                        Case 2 : C1.Width = New GridLength(0, GridUnitType.Star)
                        Case Else : C1.Width = New GridLength(2, GridUnitType.Star)
                    End Select
                    .ColumnDefinitions.Add(C1)
                Next

                AddGridTB(glSeasonW.g_RTS, "Auto", Brush1, 0, 3, "BC", 12, 1, 1, "", "")
                AddGridTB(glSeasonW.g_RTS, "Setup", Brush1, 1, 3, "BC", 12, 1, 1, "", "")
                AddGridTB(glSeasonW.g_RTS, "Start", Brush1, 1, 4, "BC", 12, 1, 1, "", "")
                AddGridTB(glSeasonW.g_RTS, "Inn Delay", Brush1, 0, 5, "BC", 12, 1, 3, "", "")
                AddGridTB(glSeasonW.g_RTS, "3", Brush1, 1, 5, "BC", 12, 1, 1, "", "")
                AddGridTB(glSeasonW.g_RTS, "6", Brush1, 1, 6, "BC", 12, 1, 1, "", "")
                AddGridTB(glSeasonW.g_RTS, "9", Brush1, 1, 7, "BC", 12, 1, 1, "", "")

                TestDordevan("Display Loop " & Format(glRTS.NoGames))
                For x As Integer = 1 To glRTS.NoGames
                    TestDordevan("GameNo " & Format(glRTS.Games.Item(x)))
                    ' Each row reads Team(0) @ Team(1).
                    Dim Txt As String = fGetNameT(glScheduleDB.Item(glRTS.Games.Item(x)).Team(0), False) & " @ " & fGetNameT(glScheduleDB.Item(glRTS.Games.Item(x)).Team(1), False)
                    AddGridTB(glSeasonW.g_RTS, Txt, Brush1, 1 + x, 1, "L", 12, 1, 1, "", "")
                    Dim im As Image = GetYesNo(glRTS.GamesAuto.Item(x))
                    ' Each toggle's tag is a letter code plus the row number, for example A4, S4
                    ' or D64 for delay 6 on row 4; RTS_Setup_Click parses these tags back.
                    im.Tag = "A" & Format(x)
                    AddHandler im.MouseDown, AddressOf RTS_Setup_Click
                    Grid.SetRow(im, 1 + x)
                    Grid.SetColumn(im, 3)
                    .Children.Add(im)

                    ' Only the row whose schedule index equals StartGame shows a tick.
                    im = GetYesNo(glRTS.StartGame = glRTS.Games.Item(x))
                    im.Tag = "S" & Format(x)
                    AddHandler im.MouseDown, AddressOf RTS_Setup_Click
                    Grid.SetRow(im, 1 + x)
                    Grid.SetColumn(im, 4)
                    .Children.Add(im)

                    ' At most one of the three delay boxes is ticked, since each compares Delay
                    ' with a single value; a delay of 0 leaves all three empty.
                    im = GetYesNo(glRTS.Delay.Item(x) = 3)
                    im.Tag = "D3" & Format(x)
                    AddHandler im.MouseDown, AddressOf RTS_Setup_Click
                    Grid.SetRow(im, 1 + x)
                    Grid.SetColumn(im, 5)
                    .Children.Add(im)

                    im = GetYesNo(glRTS.Delay.Item(x) = 6)
                    im.Tag = "D6" & Format(x)
                    AddHandler im.MouseDown, AddressOf RTS_Setup_Click
                    Grid.SetRow(im, 1 + x)
                    Grid.SetColumn(im, 6)
                    .Children.Add(im)

                    im = GetYesNo(glRTS.Delay.Item(x) = 9)
                    im.Tag = "D9" & Format(x)
                    AddHandler im.MouseDown, AddressOf RTS_Setup_Click
                    Grid.SetRow(im, 1 + x)
                    Grid.SetColumn(im, 7)
                    .Children.Add(im)
                Next

                glSeasonW.g_RTS.RowDefinitions.Item(glRTS.NoGames + 2).Height = New GridLength(glSeasonW.ActualHeight / 45)

                ' The button row spans all eight columns and centres its two buttons.
                Dim sp As New StackPanel
                Grid.SetRow(sp, glRTS.NoGames + 3)
                Grid.SetColumnSpan(sp, 8)
                sp.HorizontalAlignment = Windows.HorizontalAlignment.Center
                sp.Orientation = Orientation.Horizontal
                sp.Children.Add(AddButton("Start Simulcast", "RTS_Start", 6, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                sp.Children.Add(AddButton("Cancel", "RTS_Cancel", 6, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                .Children.Add(sp)


                glSeasonW.g_RTS.RowDefinitions.Item(glRTS.NoGames + 4).Height = New GridLength(glSeasonW.ActualHeight / 45)

            End With

            .sv_RTS.Visibility = Visibility.Visible

            ' The autoplay controls stay hidden while the grid is up; RTS_Click shows them again.
            .stk_autoplay.Visibility = Visibility.Hidden


        End With
    End Sub

    ''' <summary>
    ''' Only the RTS_Start tag launches the simulcast, and any other tag just closes the grid.
    ''' Either way the grid is emptied and a view is shown again, chosen by glData.DST: 1 gives the
    ''' replay list, 3 the team tracker, and anything else the schedule.
    ''' </summary>
    Public Sub RTS_Click(sender As Object, e As RoutedEventArgs)
        Dim Tag As Object = DirectCast(sender, FrameworkElement).Tag
        Select Case Tag
            Case "RTS_Start" : StartRTS()
        End Select
        glSeasonW.g_RTS.Children.Clear()
        glSeasonW.sv_RTS.Visibility = Visibility.Collapsed
        glSeasonW.stk_autoplay.Visibility = Visibility.Visible
        If glData.DST = 1 Then
            glSeasonW.sv_replaydaily.Visibility = Visibility.Visible
        ElseIf glData.DST = 3 Then
            glSeasonW.sv_TeamTrack.Visibility = Visibility.Visible
        Else
            glSeasonW.sv_schedule.Visibility = Visibility.Visible
        End If
    End Sub
    ''' <summary>
    ''' Applies one toggle from the grid, identified by the tag ShowRTS gave it, then redraws the
    ''' whole grid.
    ''' </summary>
    Public Sub RTS_Setup_Click(sender As Object, e As Input.MouseButtonEventArgs)
        Dim Tag As Object = DirectCast(sender, FrameworkElement).Tag
        Dim Id As String = Left(Tag, 1)
        Select Case Id
            Case "A"
                TestDordevan("Before toggle, " & Format(glRTS.GamesAuto.Count - 1) & ", " & Tag)
                ' A toggles auto setup for the row number that follows the letter.
                glRTS.GamesAuto.Item(Val(Right(Tag, Len(Tag) - 1))) = Not glRTS.GamesAuto.Item(Val(Right(Tag, Len(Tag) - 1)))

            Case "S"
                ' S stores that row's schedule index as the start game, so marking one game
                ' unmarks the previous one.
                glRTS.StartGame = glRTS.Games.Item(Val(Right(Tag, Len(Tag) - 1)))
            Case "D"
                ' For D tags the second character is the delay and the rest is the row, so D912
                ' gives delay 9 on row 12. Clicking a delay that is already ticked clears it to 0.
                Dim DelayVal As Integer = Val(Mid(Tag, 2, 1))
                If glRTS.Delay.Item(Val(Right(Tag, Len(Tag) - 2))) = DelayVal Then
                    glRTS.Delay.Item(Val(Right(Tag, Len(Tag) - 2))) = 0
                Else
                    glRTS.Delay.Item(Val(Right(Tag, Len(Tag) - 2))) = DelayVal
                End If
        End Select

        TestDordevan("Before Show RTS")
        ShowRTS()
        TestDordevan("After Show RTS")


    End Sub
    ''' <summary>
    ''' Sets up games in row order, skipping rows already marked SetUp. Auto rows are prepared by
    ''' fQuickSetUp in their slot. The first manual row gets a full setup, opens main menu screen 7
    ''' and ends the loop, so a later call carries on with the next row not yet set up. Play starts
    ''' only when no manual row is left.
    ''' </summary>
    Public Sub StartRTS()
        Dim Found As Boolean = False
        glRTS.InProgress = True
        Mouse.OverrideCursor = Cursors.Wait
        For x As Integer = 1 To glRTS.NoGames
            glMiscDB.NextGame = glRTS.Games.Item(x)
            If glRTS.SetUp.Item(x) = False Then
                If glRTS.GamesAuto.Item(x) = True Then
                    fQuickSetUp(x - 1)
                    glRTS.SetUp.Item(x) = True
                Else
                    ClearGameForStart(True, x - 1)
                    glData.RTSGame = x - 1
                    LoadUpGame()
                    SetStartingPitchers()
                    SetStartingLineups()
                    ShowMainMenu(7)
                    Found = True
                    glRTS.SetUp.Item(x) = True
                    Exit For
                End If
            End If
        Next
        If Found = False Then
            For x As Integer = 1 To glRTS.NoGames
                ' Each delay becomes a negative value eight times larger, for example 3 becomes
                ' -24, while 0 stays 0.
                glRTS.Delay.Item(x) = -glRTS.Delay.Item(x) * 8
                ' The start game's slot becomes the active one and is copied to ThisGame for
                ' ResumeRTS.
                If glRTS.StartGame = glRTS.Games.Item(x) Then
                    glData.RTSGame = x - 1
                End If
            Next
            glRTS.ThisGame = glData.RTSGame
            SetAutoAIOptions()
            DisplayPreGame()
        End If
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Reloads every slot. Games not yet archived are loaded for play, while archived ones only
    ''' have their results read back through fLoad_GA.
    ''' </summary>
    Public Sub ResumeRTS()
        For x As Integer = 1 To glRTS.NoGames
            ClearGameForStart(False, x - 1)
            If Not glScheduleDB.Item(glRTS.Games.Item(x)).Archived Then
                LoadGame(glRTS.Games.Item(x), x - 1)
            Else
                fLoad_GA(glRTS.Games.Item(x), x - 1, False)
            End If
        Next

        ' ThisGame is a slot number, so adding 1 gives its row. If that game is archived, the
        ' first unarchived row's slot takes over; if all are archived, ThisGame is left as it was.
        If glScheduleDB.Item(glRTS.Games.Item(glRTS.ThisGame + 1)).Archived Then
            For x As Integer = 1 To glRTS.NoGames
                If Not glScheduleDB.Item(glRTS.Games.Item(x)).Archived Then
                    glRTS.ThisGame = x - 1
                    Exit For
                End If
            Next
        End If

        glData.RTSGame = glRTS.ThisGame
        LoadStadium()
    End Sub
    ''' <summary>
    ''' Does nothing until the game in every slot is over. Then the loop sets glData.RTSGame to each
    ''' slot in turn before KillGame, returns to the schedule and replaces glRTS with an empty one.
    ''' </summary>
    Public Sub FinishRTS()
        For x As Integer = 0 To glRTS.NoGames - 1
            If glGA(x).Over = False Then Exit Sub
        Next
        With glData
            For .RTSGame = 0 To glRTS.NoGames - 1
                KillGame()
            Next
        End With
        ShowSchedule(False, False)
        glRTS = New c_RTSDB
    End Sub

End Module
