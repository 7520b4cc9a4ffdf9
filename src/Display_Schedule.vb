Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' The season's schedule screen (main menu 1). Its three views are chosen by glData.DST, the tabs
''' AddAPButtons draws: 1 the replay daily, 2 the schedule and 3 the team summary. The schedule view
''' lists the games of about a month, one day after another, from the Monday of
''' glMiscDB.dScheduleStartDate; glMiscDB.dScheduleCurrent is the replay's current day.
''' </summary>
Module Display_Schedule

    ''' <summary>
    ''' The row grid of each game on the page, by schedule index (Nothing when the game is not on
    ''' the page), so that UpdateSchedule can refill one game.
    ''' </summary>
    Private mGames() As Grid
    ''' <summary>
    ''' The first day after the page shown.
    ''' </summary>
    Private mEnd As Date
    Private mBrush As Brush = Brushes.Black

    ''' <summary>
    ''' bNew comes from the menu: the page goes to the current day and the header, tabs and the view
    ''' chosen by DST are all built. Without it only the current view is redrawn; bToday first moves
    ''' the page to the current day.
    ''' </summary>
    Public Sub ShowSchedule(ByVal bNew As Boolean, Optional ByVal bToday As Boolean = False)
        If bNew Or bToday Then SetScheduleToday()
        If bNew Then
            DisplayScheduleHeader()
            If glData.DST = 0 Then glData.DST = 2
            ShowScheduleType(glData.DST)
            Exit Sub
        End If

        Select Case glData.DST
            Case 1
                DisplayReplayDaily()
            Case 3
                ShowTeamSummaryNew()
            Case Else
                DrawSchedule()
        End Select
    End Sub

    ''' <summary>
    ''' A tab click (MenuBorder tags 101 to 103): shows view iType.
    ''' </summary>
    Public Sub ShowScheduleType(ByVal iType As Integer)
        glData.DST = iType
        ShowScheduleNav()
        ShowSchedule(False)
    End Sub

    ''' <summary>
    ''' Redraws the tabs and the month buttons, and shows the scroller of the view DST selects.
    ''' </summary>
    Public Sub ShowScheduleNav()
        AddAPButtons()
        With glSeasonW
            .sv_RTS.Visibility = Visibility.Collapsed
            .sv_replaydaily.Visibility = Visibility.Collapsed
            .sv_schedule.Visibility = Visibility.Collapsed
            .sv_TeamTrack.Visibility = Visibility.Collapsed
            Select Case glData.DST
                Case 1
                    .sv_replaydaily.Visibility = Visibility.Visible
                Case 3
                    .sv_TeamTrack.Visibility = Visibility.Visible
                Case Else
                    .sv_schedule.Visibility = Visibility.Visible
            End Select
        End With
    End Sub

    Public Sub DisplayScheduleHeader()
        SetHeader(glSeasonW.bdrschedule, glSeasonW.imgScheduleLogo)
        glSeasonW.lblScheduleName.FontSize = GetFontSize(20, False)
        If glMiscDB.Playoff Then
            glSeasonW.lblScheduleName.Content = glYear & " Post Season Schedule"
        Else
            glSeasonW.lblScheduleName.Content = glYear & " Season Schedule"
        End If
    End Sub

    ''' <summary>
    ''' Button type 4, the month buttons: "Nav_Minus" and "Nav_Plus" move the page a month,
    ''' "Nav_Today" goes back to the current day. The schedule view is then shown.
    ''' </summary>
    Public Sub Nav_Click(sender As Object, e As RoutedEventArgs)
        Select Case CType(sender, FrameworkElement).Tag
            Case "Nav_Minus"
                glMiscDB.dScheduleStartDate = glMiscDB.dScheduleStartDate.AddMonths(-1)
            Case "Nav_Plus"
                glMiscDB.dScheduleStartDate = glMiscDB.dScheduleStartDate.AddMonths(1)
            Case "Nav_Today"
                SetScheduleToday()
        End Select
        glData.DST = 2
        ShowSchedule(False)
        ShowScheduleNav()
    End Sub

    ''' <summary>
    ''' Called as each autoplayed game ends. The current day follows the next game, and the view
    ''' on show is brought up to date: the replay daily is drawn again (in its autoplay form), and
    ''' the schedule refills the game's row, or moves on to the game's week once the game is past
    ''' the page.
    ''' </summary>
    Public Sub UpdateSchedule(ByVal iSched As Integer)
        glMiscDB.dScheduleCurrent = fGetScheduleDate(fGetToday())
        Select Case glData.DST
            Case 1
                DisplayReplayDaily()
            Case 2
                If mGames IsNot Nothing AndAlso iSched <= UBound(mGames) AndAlso mGames(iSched) IsNot Nothing Then
                    SetGameRow(iSched)
                Else
                    glMiscDB.dScheduleStartDate = fGetScheduleDate(iSched)
                    DrawSchedule()
                End If
        End Select
        DoEvents()
    End Sub

    ''' <summary>
    ''' After a reset or a refresh: the next game is found again and the schedule pages go back to
    ''' the current day.
    ''' </summary>
    Public Sub SetFixtures()
        SetNextGame()
        SetScheduleToday()
    End Sub

    ''' <summary>
    ''' The starting pitcher (glPitchersDB index) of team iTeam, side iSide, in game iSched, or 0.
    ''' As SetStartingPitchers picks him: with real lineups the listed starter while he is still
    ''' with the team, otherwise the pitcher whose rotation has this game.
    ''' </summary>
    Public Function fGetSP(ByVal iSched As Integer, ByVal iTeam As Integer, ByVal iSide As Integer) As Integer
        If glSeasonOptions.RealLU And glScheduleDB(iSched).Game_No >= 0 Then
            Dim iP As Integer = Val(glRLUDB(1 + (iSched - 1) * 2 + iSide).StartP)
            If glPitchersDB(iP).Team = iTeam Then Return iP
        End If
        Return Library_Baseball.GetStartingPitcher(iTeam, iSched)
    End Function

    ''' <summary>
    ''' The state of the playoff or exhibition series of game iSched, counting the archived games
    ''' of its round between the same two teams up to it, for example "'27 Yankees lead series 2-1",
    ''' "'27 Yankees win series 4-0" or "Series tied 1-1". A tied game counts for Team(0), as in the
    ''' replay daily. An exhibition series runs over the whole schedule.
    ''' </summary>
    Public Function fGetSeriesStatus(ByVal iSched As Integer) As String
        Dim iWins(1) As Integer
        With glScheduleDB(iSched)
            For i As Integer = 1 To iSched
                Dim s As c_ScheduleDB = glScheduleDB(i)
                If s.Archived And s.Cancelled = False And s.Round = .Round Then
                    If (s.Team(0) = .Team(0) And s.Team(1) = .Team(1)) Or (s.Team(0) = .Team(1) And s.Team(1) = .Team(0)) Then
                        Dim iWin As Integer = s.Team(0)
                        If s.Score(0, 1) > s.Score(0, 0) Then iWin = s.Team(1)
                        If iWin = .Team(0) Then
                            iWins(0) += 1
                        Else
                            iWins(1) += 1
                        End If
                    End If
                End If
            Next

            If iWins(0) = iWins(1) Then Return "Series tied " & Format(iWins(0), "") & "-" & Format(iWins(1), "")

            Dim iLead As Integer = 0
            If iWins(1) > iWins(0) Then iLead = 1
            Dim iLength As Integer = glPlayoff.SeriesLength(.Round)
            If glSeasonOptions.Exhibition Then iLength = glScheduleDB.Count - 1

            Dim sText As String = fGetNameT(.Team(iLead), False)
            If iWins(iLead) > iLength / 2 Then
                sText = sText & " win series "
            Else
                sText = sText & " lead series "
            End If
            Return sText & Format(iWins(iLead), "") & "-" & Format(iWins(1 - iLead), "")
        End With
    End Function

    ''' <summary>
    ''' The current day is the day of the next game to play (the last game once the season is
    ''' over): the replay daily shows it and the simulcast plays its games. The page goes to it.
    ''' </summary>
    Private Sub SetScheduleToday()
        glMiscDB.dScheduleCurrent = fGetScheduleDate(fGetToday())
        glMiscDB.dScheduleStartDate = glMiscDB.dScheduleCurrent
    End Sub

    Private Function fGetToday() As Integer
        If glMiscDB.NextGame > glScheduleDB.Count - 1 Then Return glScheduleDB.Count - 1
        Return glMiscDB.NextGame
    End Function

    ''' <summary>
    ''' Builds the page: from the Monday of dScheduleStartDate for one month, a date row for each
    ''' day with games and a row for each game that is not cancelled.
    ''' </summary>
    Private Sub DrawSchedule()
        Dim dStart As Date = glMiscDB.dScheduleStartDate
        Do While dStart.DayOfWeek <> DayOfWeek.Monday
            dStart = dStart.AddDays(-1)
        Loop
        glMiscDB.dScheduleStartDate = dStart
        mEnd = dStart.AddMonths(1)

        Dim iRowH As Integer = CInt(glSeasonW.ActualHeight / 35)
        ReDim mGames(glScheduleDB.Count - 1)

        glSeasonW.sv_schedule.Height = glSeasonW.ActualHeight - glSeasonW.ActualHeight / 30 * 6
        Dim g As Grid = glSeasonW.g_Schedule
        With g
            .Children.Clear()
            .RowDefinitions.Clear()
            .ColumnDefinitions.Clear()
            .Width = glSeasonW.ActualWidth * 0.8
            .Background = Brushes.Transparent
            mBrush = Brushes.Black
            If glUserOptions.GraphicalSchedule = True Then
                .Background = New SolidColorBrush(Colors.Black)
                .Background.Opacity = 0.8
                mBrush = Brushes.White
            End If

            Dim dLast As Date = Nothing
            For i As Integer = 1 To glScheduleDB.Count - 1
                If glScheduleDB(i).Cancelled = False Then
                    Dim d As Date = fGetScheduleDate(i)
                    If d >= dStart And d < mEnd Then
                        If d <> dLast Then
                            AddGridRow(g, iRowH)
                            AddGridTB(g, fGetDayName(d.DayOfWeek + 1) & ", " & fGetMonthName(d.Month) & " " & fGetTH(d.Day) & ", " & Format(d.Year, ""),
                                      mBrush, .RowDefinitions.Count - 1, 0, "LBT", 12)
                            dLast = d
                        End If
                        AddGridRow(g, iRowH)
                        mGames(i) = New Grid
                        Grid.SetRow(mGames(i), .RowDefinitions.Count - 1)
                        .Children.Add(mGames(i))
                        SetGameRow(i)
                    End If
                End If
            Next

            If .RowDefinitions.Count = 0 Then
                AddGridRow(g, iRowH)
                AddGridTB(g, "No games from " & fGetMonthName(dStart.Month) & " " & fGetTH(dStart.Day) & " to " & fGetMonthName(mEnd.Month) & " " & fGetTH(mEnd.Day),
                          mBrush, 0, 0, "LI", 12)
            End If
        End With
        glSeasonW.sv_schedule.ScrollToHome()
    End Sub

    ''' <summary>
    ''' Fills one game's row: the teams (links to the team screen), the runs, the state, the
    ''' winning, losing and saving pitchers of a played game or the two probable starters (links to
    ''' the player screen), and a box score link for a played game.
    ''' </summary>
    Private Sub SetGameRow(ByVal iSched As Integer)
        Dim g As Grid = mGames(iSched)
        g.Children.Clear()
        g.ColumnDefinitions.Clear()
        Dim sWidth() As String = Split("3*1*0.5*3*1*2*3*3*3*2", "*")
        For i As Integer = 0 To UBound(sWidth)
            Dim cd As New ColumnDefinition
            cd.Width = New GridLength(Val(sWidth(i)), GridUnitType.Star)
            g.ColumnDefinitions.Add(cd)
        Next
        Dim LinkBrush As Brush = New SolidColorBrush(Color.FromRgb(32, 91, 176))

        With glScheduleDB(iSched)
            AddGridTB(g, fGetNameT(.Team(0), False), mBrush, 0, 0, "LY", 11, , , "1:" & Right("0000" & Format(.Team(0), ""), 4))
            AddGridTB(g, "@", mBrush, 0, 2, "C", 11)
            AddGridTB(g, fGetNameT(.Team(1), False), mBrush, 0, 3, "LY", 11, , , "1:" & Right("0000" & Format(.Team(1), ""), 4))

            If .Archived Or .inProgress Then
                AddGridTB(g, Format(.Score(0, 0), ""), mBrush, 0, 1, "RB", 11)
                AddGridTB(g, Format(.Score(0, 1), ""), mBrush, 0, 4, "RB", 11)
            End If

            If .ForFeitTeam > 0 Then
                AddGridTB(g, "Forfeit", mBrush, 0, 5, "C", 11)
            ElseIf .Archived Then
                If .inn > 9 Then
                    AddGridTB(g, "Final/" & Format(.inn, ""), mBrush, 0, 5, "C", 11)
                Else
                    AddGridTB(g, "Final", mBrush, 0, 5, "C", 11)
                End If
                If .wp > 0 Then AddGridTB(g, "W: " & Trim(glUIDDB(.wp).sName), mBrush, 0, 6, "L", 11)
                If .LP > 0 Then AddGridTB(g, "L: " & Trim(glUIDDB(.LP).sName), mBrush, 0, 7, "L", 11)
                If .sP > 0 Then AddGridTB(g, "S: " & Trim(glUIDDB(.sP).sName), mBrush, 0, 8, "L", 11)
                AddGridTB(g, "Boxscore", LinkBrush, 0, 9, "CX", 10, , , Format(iSched, "") & ":0")
            ElseIf .inProgress Then
                AddGridTB(g, .HRString, mBrush, 0, 5, "LI", 10, , 4)
            Else
                For iSide As Integer = 0 To 1
                    Dim iSP As Integer = fGetSP(iSched, .Team(iSide), iSide)
                    If iSP > 0 Then
                        Dim sHand As String = ""
                        If glPitchersDB(iSP).Switch = True Then
                            sHand = "B"
                        Else
                            Select Case glPitchersDB(iSP).Throws
                                Case 1
                                    sHand = "R"
                                Case 2
                                    sHand = "L"
                            End Select
                        End If
                        AddGridTB(g, "(" & sHand & ") " & glUIDDB(glPitchersDB(iSP).UID).fName, LinkBrush, 0, 6 + iSide, "LZ", 11, , , "1:" & Right("0000" & Format(glPitchersDB(iSP).UID, ""), 4))
                    End If
                Next
            End If
        End With
    End Sub

End Module
