' Builds the daily "Today in Baseball" replay page in the season window from the schedule,
' highlight, standings and statistics globals. DisplayReplayDaily is the entry point. If no
' uncancelled game falls on the current date, it switches to the schedule view. Otherwise it
' clears five stack panels and fills them in a fixed order: banner, standings or playoff series,
' leaders, hot hitters, highlight ranking, today's games, then the headline, play, game of the day
' and roster moves. Highlights are ranked into mHigh and mHighSort before the headline reads them.
' glTempStandings is rebuilt before the leader boards, because their qualifying thresholds read
' team game totals from it. glWeek.Dates and glRep are set before each GetBatStats or
' GetPitchStats call.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls

Module Display_Replay_Daily
    ''' <summary>
    ''' Highlights for the current date, filled by SetHighLights_D from index 1 upward; slot 0 is
    ''' left unused. Each entry's DayNumber is set to its display rank, where a lower number means a
    ''' more prominent highlight.
    ''' </summary>
    Public mHigh() As c_HighlightsDB
    ''' <summary>
    ''' Number of filled slots in mHigh and mHighSort. Zero means no highlight qualified today, and
    ''' the headline section is skipped.
    ''' </summary>
    Public mNoHigh As Integer
    ''' <summary>
    ''' Indexes into mHigh ordered by ascending rank. mHighSort(1) is always the highlight used for
    ''' the headline text and picture.
    ''' </summary>
    Public mHighSort() As Integer
    ''' <summary>
    ''' Conference colours indexed by conference number; only indexes 1 and 2 exist, and slot 0 is
    ''' unused. Headers, game boxes and stat grids look up their colour here by conference.
    ''' </summary>
    Public mConfCol(2) As Windows.Media.Color
    ''' <summary>
    ''' Light grey brush recreated on each display. Several grids are first given this brush before
    ''' their background is replaced with a conference colour.
    ''' </summary>
    Public mGridColor As Windows.Media.Brush

    ''' <summary>
    ''' Entry point for the daily replay page. It decides between the games-of-the-day schedule view
    ''' and the full replay page, sizes the replay grid from the window height, and calls each
    ''' section builder. The call order matters because later sections read globals that earlier
    ''' ones fill.
    ''' </summary>
    Public Sub DisplayReplayDaily()
        Dim iConf As Integer
        Dim iDiv As Integer

        ' Resets the week date range to an empty 51 by 5 array so that no range from an earlier
        ' display survives. The stat routines below fill in the start and end month and day.
        ReDim glWeek.Dates(50, 4)

        ' The grid brush is rebuilt on every call, so it never depends on an earlier display
        ' having run.
        mGridColor = New Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(240, 240, 240))

        'colours for conference backgrounds
        mConfCol(1) = Windows.Media.Color.FromRgb(238, 16, 74)
        ' glConfDB holds a placeholder at index 0, so a count of 2 means a single conference. In
        ' that case conference 1 uses the application background colour instead of the fixed
        ' colour set just above.
        If glConfDB.Count = 2 Then
            mConfCol(1) = glColours.Background
        End If
        ' Conference 2's colour is fixed; only conference 1 changes with the single-conference
        ' layout.
        mConfCol(2) = Windows.Media.Color.FromRgb(0, 68, 133)

        'show replay daily if normal start of day
        With glMiscDB.dScheduleCurrent
            ' iConf serves here only as a flag: it becomes 1 at the first uncancelled game whose
            ' month and day match the current date, and the loop then stops. The year is not
            ' compared.
            iDiv = 0
            For iDiv = 1 To glScheduleDB.Count - 1
                With glScheduleDB(iDiv)
                    If .Cancelled = False Then
                        If .Month = glMiscDB.dScheduleCurrent.Month Then
                            If .Day = glMiscDB.dScheduleCurrent.Day Then
                                iConf += 1
                                Exit For
                            End If
                        End If
                    End If
                End With
            Next
        End With

        ' No game was found for today. The code sets the DST mode to 2, adds the AP buttons, hides
        ' the replay and other panes, shows the plain schedule, and returns before any replay
        ' panel is touched.
        If iConf = 0 Then
            'week changes - show day of games
            glData.DST = 2
            AddAPButtons()
            With glSeasonW
                .sv_replaydaily.Visibility = Windows.Visibility.Hidden
                .sv_TeamTrack.Visibility = Windows.Visibility.Hidden
                .sv_schedule.Visibility = Windows.Visibility.Visible
                .sv_RTS.Visibility = Windows.Visibility.Hidden
            End With
            ShowSchedule(False, False)
            Exit Sub
        End If

        ' The schedule header is drawn first, even though the replay page replaces the schedule
        ' view below.
        DisplayScheduleHeader()

        With glSeasonW
            ' Sizes come from the window's ActualHeight. For a 900-pixel window the header row is
            ' 900/35 ≈ 25.7, the second row is 22.5, the scroll viewer is 900 - 900/30*6 = 720,
            ' and the grid's minimum height is 900 - 195 = 705.
            .g_ReplayDaily.RowDefinitions(0).Height = New Windows.GridLength(glSeasonW.ActualHeight / 35)
            .g_ReplayDaily.RowDefinitions(1).Height = New Windows.GridLength(glSeasonW.ActualHeight / 40)
            .sv_replaydaily.Height = glSeasonW.ActualHeight - glSeasonW.ActualHeight / 30 * 6
            .g_ReplayDaily.MinHeight = glSeasonW.ActualHeight - glSeasonW.ActualHeight / 30 * 6.5
            .sv_replaydaily.Visibility = Windows.Visibility.Visible
            .sv_schedule.Visibility = Windows.Visibility.Hidden
            .sv_RTS.Visibility = Windows.Visibility.Hidden

            ' The white background is overridden later by DisplayRDHeader, which sets a near-white
            ' brush on the same grid.
            .g_ReplayDaily.Background = Windows.Media.Brushes.White
            ' Every section below only appends children, so all five stacks must be cleared first.
            ' Without this, a second display on the same day would show every section twice.
            .stk_replaydaily1.Children.Clear()
            .stk_replaydaily2.Children.Clear()
            .stk_replaydaily3.Children.Clear()
            .stk_replaydaily4.Children.Clear()
            .stk_replaydaily5.Children.Clear()
            ' The same fGetMargin(4) thickness is applied to all five columns so that they line
            ' up.
            .stk_replaydaily1.Margin = New Windows.Thickness(fGetMargin(4))
            .stk_replaydaily2.Margin = New Windows.Thickness(fGetMargin(4))
            .stk_replaydaily3.Margin = New Windows.Thickness(fGetMargin(4))
            .stk_replaydaily4.Margin = New Windows.Thickness(fGetMargin(4))
            .stk_replaydaily5.Margin = New Windows.Thickness(fGetMargin(4))

            'daily info
            DisplayRDHeader()

            ' Playoff and exhibition seasons show series results in the first column instead of
            ' division standings. Both branches rebuild glTempStandings, and Show_BatStat_D and
            ' Show_PitchStat_D later read team game totals from it for their qualifiers.
            If glMiscDB.Playoff = True Or glSeasonOptions.Exhibition = True Then
                ShowPlayoff_D()
            Else
                'sort standings and set data
                SetWeeklyStandings_D()
            End If

            'bat/pitch stats
            Show_BatStat_D()

            'hot hitters
            For iConf = 1 To glConfDB.Count - 1
                ' One hot-hitters block per conference. The loop reuses iConf, so its earlier flag
                ' meaning no longer applies after this point.
                Show_HotHitters_D(iConf)
            Next

            'highlights
            SetHighLights_D()

            'live
            ShowGames_D()

            ' When glData.AP is set, the headline, play of the day, game of the day and roster
            ' moves are all left out, and only the sections above are shown.
            If glData.AP = True Then
            Else
                'headline
                If mNoHigh > 0 Then
                    ' Show_Headline_D reads mHigh(mHighSort(1)), so it must run after
                    ' SetHighLights_D, and only when at least one highlight qualified.
                    Show_Headline_D()
                End If

                'play of the day
                Show_PlayOD()

                'game of the day
                Show_GOW_D()

                'transactions
                Show_TRansactions_D()
            End If

        End With

    End Sub

    ''' <summary>
    ''' Picks today's game with the largest BestPlay value and loads its play-by-play. It counts the
    ''' outs recorded before that play for each batting side, works out the credited player and team
    ''' from the play's result code, and adds a panel to the third column. The panel holds the team
    ''' logo, the player picture, the name, a description and a boxscore link.
    ''' </summary>
    Public Sub Show_PlayOD()
        Dim iDay As Integer, iDI As Integer, iBP As Integer
        Dim iPID As Integer, iTeam As Integer
        Dim iNoOut(1) As Integer, iOut As Integer, bOK As Boolean
        Dim t As c_PBP

        'search for daily best play
        With glMiscDB.dScheduleCurrent
            ' A strict greater-than keeps the earliest game when BestPlay values tie. If no game
            ' today has a BestPlay above 0, iDI stays 0 and game 0 is passed to fLoad_GA.
            For iDay = 1 To glScheduleDB.Count - 1
                If glScheduleDB(iDay).Day = .Day And glScheduleDB(iDay).Month = .Month Then
                    If glScheduleDB(iDay).BestPlay > iBP Then
                        iBP = glScheduleDB(iDay).BestPlay
                        iDI = iDay
                    End If
                End If
                ' Stops at the first game of a later month; this relies on glScheduleDB being
                ' stored in date order.
                If glScheduleDB(iDay).Month > .Month Then Exit For
            Next
        End With
        ' The panel is built only if the game loads. Everything after this reads the play-by-play
        ' from glGA(glData.RTSGame), so the loaded game is expected to be in that slot.
        bOK = fLoad_GA(iDI, 0, True)

        If bOK = True Then
            'find # of outs
            For iDay = 1 To (glScheduleDB(iDI).BestPlayNo - 1)
                t = glGA(glData.RTSGame).PBP(iDay)
                For iOut = 0 To 3
                    'batter
                    If t.BaseResult(iOut) = 8 Then
                        ' BatTeam indexes the two-element iNoOut array directly, so it has to be 0
                        ' or 1.
                        iNoOut(t.BatTeam) = (iNoOut(t.BatTeam) + 1)
                    End If
                    If t.ThrowBaseResult(iOut) = 8 Then
                        iNoOut(t.BatTeam) = (iNoOut(t.BatTeam) + 1)
                    End If
                Next
                t = Nothing
            Next

            ' The best play itself, whose result code decides who gets the credit.
            t = glGA(glData.RTSGame).PBP(glScheduleDB(iDI).BestPlayNo)

            ' The result code picks the credited player: the pitcher of the fielding side (index 1
            ' - BatTeam), the batter, or the first listed fielder. For codes 17 and 18, and any
            ' unlisted code, iPID and iTeam stay 0.
            Select Case t.Result
                Case 1, 2, 3, 4, 5, 6, 12, 13, 14, 16, 19
                    'hit - on pitcher
                    iPID = glGA(glData.RTSGame).Team(1 - t.BatTeam).PitchStats(t.Pitcher).id
                    iTeam = glPitchersDB(glGA(glData.RTSGame).Team(1 - t.BatTeam).PitchRosterID(iPID)).Team
                    ' iPID is overwritten with the UID only after the team lookup, because that
                    ' lookup still needs the roster slot value.
                    iPID = glPitchersDB(glGA(glData.RTSGame).Team(1 - t.BatTeam).PitchRosterID(iPID)).UID
                Case 7, 8, 9, 10
                    'SO, walk, IBB, HBP
                    iPID = glGA(glData.RTSGame).Team(t.BatTeam).BatStats(t.Batter).id
                    iTeam = glBattersDB(glGA(glData.RTSGame).Team(t.BatTeam).BatRosterID(iPID)).Team
                    ' Same two-step lookup as for pitchers, but through the batting side's batting
                    ' roster and glBattersDB.
                    iPID = glBattersDB(glGA(glData.RTSGame).Team(t.BatTeam).BatRosterID(iPID)).UID
                Case 11, 15, 20, 99
                    'on fielder who made the play
                    iPID = t.FielderID(1)
                    iTeam = glBattersDB(glGA(glData.RTSGame).Team(1 - t.BatTeam).BatRosterID(iPID)).Team
                    iPID = glBattersDB(glGA(glData.RTSGame).Team(1 - t.BatTeam).BatRosterID(iPID)).UID
                Case 17

                Case 18

            End Select
            ' Panel layout: three fixed rows of picture height, plus two star rows for the
            ' description and the link. There are three columns, with the middle one three times
            ' as wide as each side column.
            Dim ibdr As New Grid
            Dim iborder As Integer = 18
            ibdr.Margin = New Windows.Thickness(0, 0, 0, fGetMargin(iborder))

            ' The header is added before the grid so that it sits directly above the panel in the
            ' stack.
            glSeasonW.stk_replaydaily3.Children.Add(AddReplayHeader("Play of the Day", False))
            ibdr.Background = New Windows.Media.SolidColorBrush(glColours.Background)
            ' Only the background brush is made transparent, so the text and images in the grid
            ' stay fully opaque.
            ibdr.Background.Opacity = 0.1
            glSeasonW.stk_replaydaily3.Children.Add(ibdr)

            ibdr.RowDefinitions.Add(New RowDefinition)
            ibdr.RowDefinitions.Add(New RowDefinition)
            ibdr.RowDefinitions.Add(New RowDefinition)
            ibdr.RowDefinitions.Add(New RowDefinition)
            ibdr.RowDefinitions.Add(New RowDefinition)

            ' Each of the first three rows is a thirtieth of the window height; for example, 900
            ' gives 30 pixels.
            ibdr.RowDefinitions(0).Height = New Windows.GridLength(glSeasonW.ActualHeight / 10 / 3)
            ibdr.RowDefinitions(1).Height = New Windows.GridLength(glSeasonW.ActualHeight / 10 / 3)
            ibdr.RowDefinitions(2).Height = New Windows.GridLength(glSeasonW.ActualHeight / 10 / 3)

            ibdr.ColumnDefinitions.Add(New ColumnDefinition)
            ibdr.ColumnDefinitions.Add(New ColumnDefinition)
            ibdr.ColumnDefinitions.Add(New ColumnDefinition)

            ibdr.ColumnDefinitions(1).Width = New GridLength(3, GridUnitType.Star)
            'team logo
            Dim s As String
            ' fGetTeamLogo returns a file name relative to the user's logos folder. An empty
            ' result means no logo, and the image is skipped.
            s = fGetTeamLogo(iTeam, "")
            If s <> "" Then
                ' If the picture fails to load, a message box names the path and the panel is
                ' built without the logo; the rest of the display continues.
                Try
                    Dim iMainImage As New Windows.Media.Imaging.BitmapImage(New System.Uri(glUserPath & "pictures\logos\" & s))
                    Dim iImg As New Image With {.Source = iMainImage}
                    With iImg
                        .HorizontalAlignment = HorizontalAlignment.Right
                        .VerticalAlignment = VerticalAlignment.Stretch
                        .Margin = New Thickness(5, 2, 10, 2)
                        .MaxHeight = glSeasonW.ActualHeight / 15
                    End With
                    Grid.SetRowSpan(iImg, 3)
                    Grid.SetColumn(iImg, iDay * 2)
                    ibdr.Children.Add(iImg)
                Catch
                    MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & s)
                End Try
            End If
            'player pic
            s = fGetPPic(iPID, iTeam)
            If s <> "" Then
                Try
                    Dim iImg As Image = New Image
                    Dim iMainImage As New Windows.Media.Imaging.BitmapImage(New System.Uri(s))
                    With iImg
                        .Source = iMainImage
                        .HorizontalAlignment = HorizontalAlignment.Left
                        .VerticalAlignment = VerticalAlignment.Top
                        .Margin = New Thickness(5, 2, 10, 2)
                        .MaxHeight = glSeasonW.ActualHeight / 10
                    End With
                    Grid.SetRowSpan(iImg, 3)
                    ibdr.Children.Add(iImg)
                Catch
                    MsgBox("Picture file error: " & s)
                End Try

            End If

            'name 
            AddGridTB(ibdr, fGetFullName(iPID), Windows.Media.Brushes.Black, 1, 1, "CB", 12, 1, 1, "", "")

            ' The description spans all three columns of row 3. It is built from the best play
            ' plus the out tallies counted above, so the text reflects the situation before the
            ' play.
            AddGridTB(ibdr, fGetPlayOWDescription(glGA(glData.RTSGame).PBP(glScheduleDB(iDI).BestPlayNo), iNoOut(0), iNoOut(1), glScheduleDB(iDI).BestPlayNo, True), Windows.Media.Brushes.Black, 3, 0, "L.", 10, 1, 3, "", "")

            'link
            AddGridTB(ibdr, "Boxscore", glData.LinkBrush, 4, 0, "CX", 10, 1, 3, Format(iDI, "") & ":0", "")

            t = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Lists today's roster moves for every team that plays today. For each batter on a playing
    ''' team, the code compares the Profile.INJ status at the team's current game with the previous
    ''' and next game, turns a change into a move code, sorts the moves by team name and then by
    ''' code, and writes them under "Today's Roster Movements".
    ''' </summary>
    Public Sub Show_TRansactions_D()
        ' Each entry holds the day in Data(1), the batter index in Data(2), the move code in
        ' Data(3), games out in Data(4), the month in Data(5), the year in Data(6) and the team in
        ' Data(7).
        Dim TRC As New Collection(Of c_Stats1_COL)
        'sort order - team name, then move
        Dim iSort() As Integer, iDay As Integer, iGame As Integer, iDP As Integer
        Dim iR As Integer, iT As Integer, ilasttm As Integer
        Dim iWho As Integer, iStr As String, iGames As Integer
        Dim iD1 As Integer, iD2 As Integer, iT1 As Integer
        Dim sMove As String
        Dim t As New Grid

        With glMiscDB.dScheduleCurrent
            ' Both teams of every game dated today are examined, so a team with two games today is
            ' scanned once per game.
            For iD1 = 1 To (glScheduleDB.Count - 1)
                If glScheduleDB(iD1).Month = .Month Then
                    If glScheduleDB(iD1).Day = .Day Then
                        'found date of schedule

                        'loop through teams
                        For iT1 = 0 To 1
                            iGames = 0
                            ' Games(0) holds the team's game count, and Games(1..n) hold schedule
                            ' indexes. iDP becomes this game's position in the team's own
                            ' sequence, and the INJ rows are indexed by that position.
                            For iGame = 1 To glTeamGamesDB(glScheduleDB(iD1).Team(iT1)).Games(0)
                                If glTeamGamesDB(glScheduleDB(iD1).Team(iT1)).Games(iGame) = iD1 Then
                                    iDP = iGame
                                    Exit For
                                End If
                            Next

                            'loop thru all batters
                            For iD2 = 1 To (glBattersDB.Count - 1)
                                With glBattersDB(iD2)
                                    If .Team = glScheduleDB(iD1).Team(iT1) Then
                                        'check injury transactions
                                        iR = 1
                                        iWho = 0
                                        ' A change from this game to the next, where the next
                                        ' status is 3, is a new injury (code 2). The loop then
                                        ' counts how many games in a row stay at 3. For example,
                                        ' if INJ at iDP+1 and iDP+2 is 3 and at iDP+3 is 0, then
                                        ' iR = 2 and the text reads "Injured for 2 games".
                                        If .Profile.INJ(iDP, 0) <> .Profile.INJ(iDP + 1, 0) Then
                                            If .Profile.INJ(iDP + 1, 0) = 3 Then
                                                'count how many days until return
                                                iDay = iDP + 1
                                                Do
                                                    iDay = iDay + 1
                                                    If .Profile.INJ(iDay, 0) = 3 Then
                                                        iR += 1
                                                    End If
                                                Loop While .Profile.INJ(iDay, 0) = 3
                                                iWho = 2
                                            End If
                                        End If
                                        ' Codes 1, 3, 4, 5 and 6 come from a change against the
                                        ' previous game, so none can appear on a team's first
                                        ' game. These codes override an injury code 2 set just
                                        ' above.
                                        If iDP > 1 Then
                                            If .Profile.INJ(iDP, 0) <> .Profile.INJ(iDP - 1, 0) Then
                                                ' Status 1 now gives code 1 (traded). Status 2 after
                                                ' a status below 1 gives code 3 (dropped). Status
                                                ' below 1 gives code 6 (added), or code 4 when the
                                                ' previous status was 3 (back from injury), or code
                                                ' 5 when it was 1 (received in a trade).
                                                Select Case .Profile.INJ(iDP, 0)
                                                    Case 1
                                                        iWho = 1
                                                    Case 2
                                                        If .Profile.INJ(iDP - 1, 0) < 1 Then
                                                            iWho = 3
                                                        End If
                                                    Case Is < 1
                                                        iWho = 6
                                                        If .Profile.INJ(iDP - 1, 0) = 3 Then
                                                            iWho = 4
                                                        End If
                                                        'promotion/trade
                                                        If .Profile.INJ(iDP - 1, 0) = 1 Then
                                                            iWho = 5
                                                        End If
                                                End Select
                                            End If
                                        End If

                                        'demotions if 25 man or missed games
                                        If glSeasonOptions.Roster25 = True Or glSeasonOptions.MissedGames = True Then
                                            Select Case iWho
                                                Case 3, 6
                                                    iWho = 0
                                            End Select
                                        End If

                                        If iWho <> 0 Then
                                            'injury/promotion/drop
                                            'make entry
                                            TRC.Add(New c_Stats1_COL(7))
                                            ' Collection(Of T) is zero-based, so Count - 1 is the
                                            ' entry just added.
                                            With TRC(TRC.Count - 1)
                                                .Data(1) = glScheduleDB(iD1).Day
                                                .Data(2) = iD2
                                                .Data(3) = iWho
                                                .Data(4) = iR
                                                .Data(5) = glScheduleDB(iD1).Month
                                                .Data(6) = glScheduleDB(iD1).Year
                                                .Data(7) = glScheduleDB(iD1).Team(iT1)
                                            End With
                                        End If
                                    End If
                                End With
                            Next
                        Next
                    End If
                End If
            Next
        End With

        'check for real trans
        If TRC.Count > 0 Then
            'sort - team
            ReDim iSort(TRC.Count - 1)
            ' The sort permutes iSort and leaves TRC unchanged. This bubble sort repeats passes
            ' until one makes no swap, which leaves iD1 at 1. The key is the trimmed team name,
            ' then the move code ascending.
            For iD1 = 0 To (TRC.Count - 1)
                iSort(iD1) = iD1
            Next
            Do
                iD1 = 1
                For iD2 = 0 To (TRC.Count - 2)
                    'char check
                    iT = False
                    If Trim(glTeamsDB(TRC(iSort(iD2)).Data(7)).Name) > Trim(glTeamsDB(TRC(iSort(iD2 + 1)).Data(7)).Name) Then
                        iT = True
                    End If
                    'real trans - check move after teamname
                    If Trim(glTeamsDB(TRC(iSort(iD2)).Data(7)).Name) = Trim(glTeamsDB(TRC(iSort(iD2 + 1)).Data(7)).Name) Then
                        If TRC(iSort(iD2)).Data(3) > TRC(iSort(iD2 + 1)).Data(3) Then
                            iT = True
                        End If
                    End If
                    If iT = True Then
                        iD1 = 0
                        ' iStr, a String, holds the index during the swap; the value passes
                        ' through an implicit string conversion.
                        iStr = iSort(iD2)
                        iSort(iD2) = iSort(iD2 + 1)
                        iSort(iD2 + 1) = iStr
                    End If
                Next
            Loop Until iD1 = 1


        End If

        ' iR is the current grid row, and starting at -1 puts the first team name on row 0. iDP is
        ' reused to hold the last team printed, with -1 meaning none yet.
        iR = -1
        ilasttm = 0
        iDP = -1
        ' The grid starts with one row so that the first team name has a place even before any row
        ' is added inside the loop.
        AddGridRow(t, CInt(glSeasonW.ActualHeight / 45))
        glSeasonW.stk_replaydaily3.Children.Add(AddReplayHeader("Today's Roster Movements", False))
        t.Background = New Windows.Media.SolidColorBrush(glColours.Background)
        t.Background.Opacity = 0.1

        If TRC.Count > 0 Then
            For iD1 = 0 To (TRC.Count - 1)
                With TRC(iSort(iD1))
                    ' Because entries are sorted by team name, each team's moves arrive together,
                    ' and its name is written once before them.
                    If .Data(7) <> iDP Then
                        'team change
                        iR = iR + 1
                        ' The first team name uses the row that already exists; each later team
                        ' adds a new row first.
                        If iR <> 0 Then
                            AddGridRow(t, CInt(glSeasonW.ActualHeight / 45))
                        End If
                        AddGridTB(t, Trim(glTeamsDB(.Data(7)).Name), Windows.Media.Brushes.Black, iR, 0, "BIL", 10, 1, 1, "", "")
                        iDP = .Data(7)
                    End If

                    iStr = fGetFullName(glBattersDB(.Data(2)).UID)
                    Select Case .Data(3)
                        Case 1
                            'trade

                            sMove = "Traded"
                            ' With the real-transactions option on, code 1 is worded as a roster
                            ' removal rather than a trade.
                            If glSeasonOptions.RealTrans = True Then
                                sMove = "Removed from Roster"
                            End If
                        Case 2
                            'injury
                            sMove = "Injured for " & Format(.Data(4), "") & " games"
                            ' Singular form: "Injured for 1 games" loses its final "s" and becomes
                            ' "Injured for 1 game".
                            If .Data(4) = 1 Then
                                sMove = Left(sMove, Len(sMove) - 1)
                            End If
                        Case 6
                            'promotion
                            sMove = "Added to Roster"
                        Case 3
                            'drop
                            sMove = "Removed from Roster"
                        Case 4
                            sMove = "Returned from Injury"
                        Case 5
                            sMove = "Received from Trade"
                            ' With the real-transactions option on, code 5 is worded as a roster
                            ' addition rather than a trade.
                            If glSeasonOptions.RealTrans = True Then
                                sMove = "Added to Roster"
                            End If
                    End Select

                    ' Each move gets its own new row below its team name.
                    iR += 1
                    AddGridRow(t, CInt(glSeasonW.ActualHeight / 45))
                    AddGridTB(t, iStr & " : " & sMove, Windows.Media.Brushes.Black, iR, ilasttm, "L", 10, 1, 1, "", "")

                End With
            Next

        End If

        ' The grid is added to the third column after all its rows are filled; when there are no
        ' moves, only the header and an empty shaded grid appear.
        t.Margin = New Windows.Thickness(0, 0, 0, 0)
        glSeasonW.stk_replaydaily3.Children.Add(t)
    End Sub

    ''' <summary>
    ''' For each conference, adds a header and then one bordered box for each uncancelled game today
    ''' whose Team(1) belongs to that conference. With one conference, everything goes to the second
    ''' column. Otherwise conference 1 goes to the first column and the others to the fifth.
    ''' </summary>
    Public Sub ShowGames_D()
        Dim iConf As Integer, iD1 As Integer
        Dim iTeam As Integer, t3 As String = ""
        Dim t As Border, g As Grid

        For iConf = 1 To glConfDB.Count - 1
            t3 = ""
            t3 = glConfDB(iConf).Name & " Schedule"

            If glConfDB.Count = 2 Then
                ' In a single-conference league the header always uses colour 1. In
                ' multi-conference leagues every conference other than 1 uses colour 2.
                glSeasonW.stk_replaydaily2.Children.Add(AddConfHeader(t3, 1))
            Else
                If iConf = 1 Then
                    glSeasonW.stk_replaydaily1.Children.Add(AddConfHeader(t3, 1))
                Else
                    glSeasonW.stk_replaydaily5.Children.Add(AddConfHeader(t3, 2))
                End If
            End If

            With glMiscDB.dScheduleCurrent
                For iD1 = 1 To (glScheduleDB.Count - 1)
                    With glScheduleDB(iD1)
                        If .Cancelled = False Then
                            If .Month = glMiscDB.dScheduleCurrent.Month Then
                                If .Day = glMiscDB.dScheduleCurrent.Day Then
                                    'todays game
                                    iTeam = .Team(1)
                                    ' A game's conference is decided only by Team(1); an
                                    ' interconference game appears under Team(1)'s conference.
                                    If glTeamsDB(iTeam).Conf = iConf Then
                                        t = New Border
                                        t.BorderBrush = New Windows.Media.SolidColorBrush(mConfCol(iConf))
                                        t.BorderThickness = New Windows.Thickness(1)
                                        t.CornerRadius = New Windows.CornerRadius(0)
                                        ' The border and the fill share the conference colour, but
                                        ' only the fill is made 10% opaque.
                                        t.Background = New Windows.Media.SolidColorBrush(mConfCol(iConf))
                                        t.Background.Opacity = 0.1

                                        g = New Grid
                                        t.Margin = New Windows.Thickness(0, fGetMargin(8), 0, 0)
                                        g.Margin = New Windows.Thickness(fGetMargin(8))
                                        g.RowDefinitions.Add(New RowDefinition)
                                        g.RowDefinitions.Add(New RowDefinition)
                                        g.ColumnDefinitions.Add(New ColumnDefinition)
                                        g.ColumnDefinitions.Add(New ColumnDefinition)
                                        g.ColumnDefinitions.Add(New ColumnDefinition)
                                        ' The name column gets three star units, and the two score
                                        ' and innings columns get one each.
                                        g.ColumnDefinitions(0).Width = New GridLength(3, GridUnitType.Star)
                                        'names
                                        AddGridTB(g, fGetNameT(.Team(0), False), Windows.Media.Brushes.Black, 0, 0, "L", 10, 1, 1, "", "")
                                        AddGridTB(g, fGetNameT(.Team(1), False), Windows.Media.Brushes.Black, 1, 0, "L", 10, 1, 1, "", "")


                                        'scores
                                        If .ForFeitTeam > 0 Then
                                            'forfeit
                                            If .Archived = True Then
                                                AddGridTB(g, "By Forfeit", Windows.Media.Brushes.Black, (.ForFeitTeam - 1), 1, "RB", 10, 1, 99, "", "")
                                            Else
                                                AddGridTB(g, "By Forfeit", Windows.Media.Brushes.Black, (.ForFeitTeam - 1), 1, "RB", 10, 1, 99, "", "")
                                            End If
                                        Else
                                            ' Scores appear only for archived games: Score(0,0) on
                                            ' Team(0)'s row and Score(0,1) on Team(1)'s row, in
                                            ' column 2.
                                            If .Archived = True Then
                                                'score
                                                AddGridTB(g, Format(.Score(0, 0), ""), Windows.Media.Brushes.Black, 0, 2, "RB", 10, 1, 1, "", "")
                                                AddGridTB(g, Format(.Score(0, 1), ""), Windows.Media.Brushes.Black, 1, 2, "RB", 10, 1, 1, "", "")
                                            End If
                                            'innings
                                            If .inn > 9 Then
                                                AddGridTB(g, "(" & Format(.inn, "") & ")", Windows.Media.Brushes.Black, 0, 1, "R", 10, 2, 1, "", "")
                                            End If
                                        End If
                                        t.Child = g
                                        ' The game box goes to the same column that received this
                                        ' conference's header above.
                                        If glConfDB.Count = 2 Then
                                            glSeasonW.stk_replaydaily2.Children.Add(t)
                                        Else
                                            If iConf = 1 Then
                                                glSeasonW.stk_replaydaily1.Children.Add(t)
                                            Else
                                                glSeasonW.stk_replaydaily5.Children.Add(t)
                                            End If

                                        End If

                                        ' Archived games gain a third row holding a boxscore link
                                        ' tagged with the schedule index, for example "57:0".
                                        If .Archived = True Then
                                            'boxscore link
                                            g.RowDefinitions.Add(New RowDefinition)
                                            AddGridTB(g, "Boxscore", glData.LinkBrush, 2, 0, "CX", 10, 1, 3, Format(iD1, "") & ":0", "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Shows the game of the day: today's game with the highest FanRating, which must be above 0.
    ''' Ties keep the earliest game. The panel holds both team logos, the rating,
    ''' fGetGOWDescription's text and a boxscore link.
    ''' </summary>
    Public Sub Show_GOW_D()
        Dim iFR As Integer, iGame As Integer, i As Integer
        Dim iBorder As Integer = 18

        With glMiscDB.dScheduleCurrent
            For i = 1 To glScheduleDB.Count - 1
                With glScheduleDB(i)
                    If .Month = glMiscDB.dScheduleCurrent.Month Then
                        If .Day = glMiscDB.dScheduleCurrent.Day Then
                            If .FanRating > iFR Then
                                iFR = .FanRating
                                iGame = i
                            End If
                        End If
                    End If
                End With
            Next
        End With

        ' iGame stays 0 when no game today has a positive fan rating, and the whole section is
        ' then omitted.
        If iGame > 0 Then
            'FOUND A GOW
            Dim ibdr As New Grid
            Dim iBox As Windows.Controls.Image
            Dim img As Windows.Media.Imaging.BitmapImage
            Dim iStr As String

            glSeasonW.stk_replaydaily3.Children.Add(AddReplayHeader("Game of the Day", False))

            ibdr.Background = New Windows.Media.SolidColorBrush(glColours.Background)
            ibdr.Background.Opacity = 0.1
            glSeasonW.stk_replaydaily3.Children.Add(ibdr)

            ' Four rows and three columns; the middle column is three times as wide and holds the
            ' rating between the two logos.
            ibdr.Margin = New Windows.Thickness(0, 0, 0, fGetMargin(iBorder))
            ibdr.RowDefinitions.Add(New RowDefinition)
            ibdr.RowDefinitions.Add(New RowDefinition)
            ibdr.RowDefinitions.Add(New RowDefinition)
            ibdr.RowDefinitions.Add(New RowDefinition)
            ibdr.ColumnDefinitions.Add(New ColumnDefinition)
            ibdr.ColumnDefinitions.Add(New ColumnDefinition)
            ibdr.ColumnDefinitions.Add(New ColumnDefinition)
            ibdr.ColumnDefinitions(1).Width = New GridLength(3, GridUnitType.Star)
            'team logo
            For i = 0 To 1
                iStr = fGetTeamLogo(glScheduleDB(iGame).Team(i), "")
                If iStr <> "" Then
                    Try
                        img = New Windows.Media.Imaging.BitmapImage(New System.Uri(glUserPath & "pictures\logos\" & iStr))
                        iBox = New Image With {.Source = img}
                        With iBox
                            .HorizontalAlignment = HorizontalAlignment.Right
                            .VerticalAlignment = VerticalAlignment.Stretch
                            .Margin = New Thickness(5, 2, 10, 2)
                            .MaxHeight = glSeasonW.ActualHeight / 10
                        End With
                        Grid.SetRowSpan(iBox, 2)
                        Grid.SetColumn(iBox, i * 2)
                        ibdr.Children.Add(iBox)
                    Catch
                        MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & iStr)
                    End Try
                End If
            Next

            'fan rating
            AddGridTB(ibdr, "Fan Rating " & Format(iFR, ""), Windows.Media.Brushes.Black, 1, 1, "CB", 10, 1, 1, "", "")

            'descrip
            AddGridTB(ibdr, fGetGOWDescription(iGame, True, False), Windows.Media.Brushes.Black, 2, 0, "L.", 10, 1, 3, "", "")

            'link
            AddGridTB(ibdr, "Boxscore", glData.LinkBrush, 4, 0, "CX", 10, 1, 3, Format(iGame, "") & ":0", "")
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds mHigh and mHighSort from the glHighlightsDB entries whose game is scheduled today.
    ''' Each entry is given a rank from its type and stored in DayNumber, and the index list is then
    ''' bubble-sorted so that the most prominent highlight comes first.
    ''' </summary>
    Public Sub SetHighLights_D()
        Dim iA As Integer, iPl As Integer, iCO As Boolean, iH As Integer
        ' Both arrays are cut back to a single unused slot 0 so that the filled entries start at
        ' index 1 and match mNoHigh.
        ReDim mHigh(0)
        ReDim mHighSort(0)
        mNoHigh = 0

        'get schedule highlights
        With glMiscDB.dScheduleCurrent
            For iA = 0 To (glHighlightsDB.Count - 1)
                ' Only highlights attached to a real schedule game (Game > 0) can be matched
                ' against today's date.
                If glHighlightsDB(iA).Game > 0 Then
                    If glScheduleDB(glHighlightsDB(iA).Game).Month = .Month Then
                        If glScheduleDB(glHighlightsDB(iA).Game).Day = .Day Then
                            iPl = 0
                            'rank highlights
                            Select Case glHighlightsDB(iA).type
                                Case 22
                                    iPl = 1
                                    'no hitter
                                Case 31
                                    iPl = 2
                                    'triple play
                                Case 6
                                    iPl = 3
                                    'cycle
                                Case 10
                                    iPl = 4
                                    'grand slam walk off
                                Case 1
                                    'hit
                                    iPl = 5
                                Case 5
                                    'rbi
                                    iPl = 6
                                Case 4
                                    'hr
                                    iPl = 10
                                Case 25
                                    'vs 12
                                    iPl = 7
                                Case 2
                                    'double
                                    iPl = 8
                                Case 3
                                    'triple
                                    iPl = 9
                                Case 23, 7, 8, 9, 24

                                    'winning stats not stored with continuous highlights
                                    If glHighlightsDB(iA).type = 23 Then
                                        If glHighlightsDB(iA).Pitchers(2) = 0 Then
                                            iPl = 9
                                        End If
                                    End If
                            End Select

                            'check if highlights should be displayed or not
                            If iPl > 0 Then
                                'made it
                                mNoHigh += 1
                                ' Both arrays grow by one slot for each accepted highlight, and
                                ' mHighSort starts as the identity order.
                                ReDim Preserve mHigh(mNoHigh)
                                ReDim Preserve mHighSort(mNoHigh)
                                mHigh(mNoHigh) = glHighlightsDB(iA)
                                mHighSort(mNoHigh) = mNoHigh
                                ' The rank is stored in the DayNumber field, and the sort below
                                ' and nothing else reads it in this module.
                                mHigh(mNoHigh).DayNumber = iPl
                            End If
                        End If
                    End If
                End If
            Next
        End With

        'sort highlights by rank
        'bubble
        Do
            ' Bubble sort on mHighSort by ascending rank, repeated until a pass makes no swap.
            ' Strict greater-than keeps ties in their collection order. For example, ranks 5, 1,
            ' 10 in slots 1 to 3 sort to the order 2, 1, 3.
            iCO = True
            For iA = 1 To (mNoHigh - 1)
                'high
                If mHigh(mHighSort(iA)).DayNumber > mHigh(mHighSort(iA + 1)).DayNumber Then
                    iH = mHighSort(iA)
                    mHighSort(iA) = mHighSort(iA + 1)
                    mHighSort(iA + 1) = iH
                    iCO = False
                End If
            Next
        Loop Until iCO = True

    End Sub

    ''' <summary>
    ''' Shows the top-ranked highlight, mHigh(mHighSort(1)), as the headline panel. The title comes
    ''' from fWeek_HeadLine_D, the text from fGetHeadlineDescription, and there is a player picture
    ''' where the type has one and a boxscore link.
    ''' </summary>
    Public Sub Show_Headline_D()
        Dim i As Integer, iAD As Integer, bPic As Boolean
        Dim t As c_HighlightsDB

        'high pic - uid
        iAD = 0

        'highlight
        t = mHigh(mHighSort(1))

        'team
        i = t.Team

        'set triggers defaults
        bPic = True
        ' By default the picture shows the highlight's UID player; some types change that below.
        iAD = t.UID
        'some triggers have no pic - set variables here
        Select Case t.type
            ' Types 22 and 23 show no picture when Pitchers(2) is set. Otherwise the picture is of
            ' the player in Pitchers(1).
            Case 22, 23
                'no hitter, continuous hits
                If t.Pitchers(2) > 0 Then
                    bPic = False
                Else
                    'hitter
                    iAD = t.Pitchers(1)
                End If
            Case 31
                'triple play
                bPic = False
        End Select

        Dim sMainGrid As New Grid
        sMainGrid.Margin = New Windows.Thickness(0, 0, 0, fGetMargin(20))
        ' The header text is built by fWeek_HeadLine_D, which reads the same top-ranked highlight.
        glSeasonW.stk_replaydaily3.Children.Add(AddReplayHeader(fWeek_HeadLine_D(), False))
        sMainGrid.Background = New Windows.Media.SolidColorBrush(glColours.Background)
        sMainGrid.Background.Opacity = 0.1
        glSeasonW.stk_replaydaily3.Children.Add(sMainGrid)
        sMainGrid.RowDefinitions.Add(New RowDefinition)
        sMainGrid.RowDefinitions.Add(New RowDefinition)
        sMainGrid.ColumnDefinitions.Add(New ColumnDefinition)
        sMainGrid.ColumnDefinitions.Add(New ColumnDefinition)
        ' The text column is four times the width of the picture column.
        sMainGrid.ColumnDefinitions(1).Width = New GridLength(4, GridUnitType.Star)

        If bPic = True Then
            'pic
            Dim s As String
            ' The picture is looked up by player id together with the highlight's team.
            s = fGetPPic(iAD, i)
            If s <> "" Then
                Try
                    Dim iImg As New Image
                    Dim img As New Windows.Media.Imaging.BitmapImage(New System.Uri(s))
                    With iImg
                        .Source = img
                        .HorizontalAlignment = HorizontalAlignment.Left
                        .VerticalAlignment = VerticalAlignment.Top
                        .Margin = New Thickness(5, 2, 10, 2)
                        .MaxHeight = glSeasonW.ActualHeight / 10
                    End With
                    Grid.SetRow(iImg, 0)
                    Grid.SetRowSpan(iImg, 2)
                    sMainGrid.Children.Add(iImg)
                Catch
                    MsgBox("Picture file error: " & s)
                End Try
            End If
        End If

        'headline description
        AddGridTB(sMainGrid, fGetHeadlineDescription(mHigh(mHighSort(1)), False), Windows.Media.Brushes.Black, 0, 1, "L.", 10, 1, 1, "", "")

        ' The boxscore link sits on row 1, tagged with the highlight's schedule game, for example
        ' "88:0".
        AddGridTB(sMainGrid, "Boxscore", glData.LinkBrush, 1, 0, "CX", 10, 1, 3, Format(mHigh(mHighSort(1)).Game, "") & ":0", "")

        t = Nothing
    End Sub

    ''' <summary>
    ''' Returns headline text for the top-ranked highlight by passing a key chosen from its type to
    ''' fGetWeekly_INI. Types not listed leave the function value unassigned, which a String
    ''' function returns as Nothing.
    ''' </summary>
    Public Function fWeek_HeadLine_D() As String
        Dim t As c_HighlightsDB, bL As Boolean, iR As Integer
        t = mHigh(mHighSort(1))
        Select Case t.type
            Case 22
                'no hitter
                If t.Pitchers(2) = 0 Then
                    ' For type 22 with no second pitcher, the game is loaded so that the pitcher's
                    ' batters-faced count can choose between two headlines.
                    bL = fLoad_GA(t.Game, 0, True)
                    If bL = True And t.Pitchers(1) > 0 Then
                        iR = 0
                        ' iR is the winning side: 1 when Team(1) outscored Team(0), otherwise 0.
                        ' The score is read from glGA slot 0.
                        If glGA(0).Team(1).Score > glGA(0).Team(0).Score Then
                            iR = 1
                        End If
                        ' Exactly 27 batters faced selects the "Perfect_H" text; any other count
                        ' gives "Hit0_H".
                        If fFindStatsP(iR, t.Pitchers(1)).BF(0) = 27 Then
                            'must check BF 
                            fWeek_HeadLine_D = fGetWeekly_INI("Perfect_H", mHigh(mHighSort(1)), False)
                        Else
                            fWeek_HeadLine_D = fGetWeekly_INI("Hit0_H", mHigh(mHighSort(1)), False)
                        End If
                    Else
                        ' If the game fails to load or no pitcher is recorded, the plain "Hit0_H"
                        ' text is used.
                        fWeek_HeadLine_D = fGetWeekly_INI("Hit0_H", mHigh(mHighSort(1)), False)
                    End If
                Else
                    ' When a second pitcher is recorded, the "Hit0C_H" text is used instead.
                    fWeek_HeadLine_D = fGetWeekly_INI("Hit0C_H", mHigh(mHighSort(1)), False)
                End If
            Case 31
                'triple play
                fWeek_HeadLine_D = fGetWeekly_INI("TP_H", mHigh(mHighSort(1)), False)
            Case 6
                'cycle
                fWeek_HeadLine_D = fGetWeekly_INI("Cycle_H", mHigh(mHighSort(1)), False)
            Case 10
                'gs win off
                fWeek_HeadLine_D = fGetWeekly_INI("GSWO_H", mHigh(mHighSort(1)), False)
            Case 1
                'hit
                fWeek_HeadLine_D = fGetWeekly_INI("Hit_H", mHigh(mHighSort(1)), False)
            Case 23
                'continuous hits
                fWeek_HeadLine_D = fGetWeekly_INI("Hit1_H", mHigh(mHighSort(1)), False)
            Case 5
                'rbi
                fWeek_HeadLine_D = fGetWeekly_INI("RBI_H", mHigh(mHighSort(1)), False)
            Case 4
                'hr
                fWeek_HeadLine_D = fGetWeekly_INI("HR_H", mHigh(mHighSort(1)), False)
            Case 25
                'vs 12
                fWeek_HeadLine_D = fGetWeekly_INI("K12_H", mHigh(mHighSort(1)), False)
            Case 2
                'double
                fWeek_HeadLine_D = fGetWeekly_INI("D_H", mHigh(mHighSort(1)), False)
            Case 3
                'triple
                fWeek_HeadLine_D = fGetWeekly_INI("T_H", mHigh(mHighSort(1)), False)
        End Select
        t = Nothing
    End Function

    ''' <summary>
    ''' Fills the banner border with a three-column grid on a background picture. It shows the
    ''' title, the current date and an issue number, clears both daily title text blocks, and styles
    ''' them for the regular season.
    ''' </summary>
    Public Sub DisplayRDHeader()
        'intro section
        Dim iBdrMain As Border = glSeasonW.bdr_replaydaily
        Dim iMain As New Grid
        Dim iStr As String
        Dim iCD As Integer, iIssue As Integer

        iMain.Margin = New Windows.Thickness(5, 0, 5, 0)
        iMain.HorizontalAlignment = HorizontalAlignment.Stretch
        iMain.VerticalAlignment = VerticalAlignment.Stretch
        For icol = 1 To 3
            Dim iCol3 As New ColumnDefinition
            iCol3.Width = New GridLength(1, GridUnitType.Star)
            iMain.ColumnDefinitions.Add(iCol3)
        Next
        iBdrMain.Child = iMain
        ' The background image comes from the install path glPath, not the user path that the logo
        ' and player pictures use.
        LoadBackground(glPath & "pictures\rdheader.jpg", glSeasonW.bdr_replaydaily)

        ' The banner row height is a twentieth of the window height; for example, 900 gives 45
        ' pixels.
        AddGridRow(iMain, CInt(glSeasonW.ActualHeight / 20))
        AddGridTB(iMain, "Today in Baseball", Windows.Media.Brushes.White, 1, 1, "CB", 24, 2, 1, "", "")

        With glMiscDB.dScheduleCurrent

            ' DayOfWeek is zero-based, so 1 is added before the value reaches fGetDayName.
            iStr = fGetDayName(.DayOfWeek + 1) & ", " & fGetMonthName(.Month) & " " & Format(.Day, "") & ", " & Format(.Year, "")
            AddGridTB(iMain, iStr, Windows.Media.Brushes.White, 1, 2, "Rv", 12, 2, 1, "", "")

            'issue
            iCD = 0
            iIssue = 0
            ' The issue number counts changes of day number while walking the schedule from the
            ' start, and stops at the first entry with today's day and month. For example, entries
            ' dated days 1, 1, 2, 2, 3 give issue 3 on day 3. The walk relies on the schedule's
            ' date order.
            For iD1 = 1 To (glScheduleDB.Count - 1)
                If glScheduleDB(iD1).Day <> iCD Then
                    'changed date
                    iIssue = iIssue + 1
                    iCD = glScheduleDB(iD1).Day
                    If glScheduleDB(iD1).Day = .Day Then
                        If glScheduleDB(iD1).Month = .Month Then
                            Exit For
                        End If
                    End If
                End If
            Next

        End With

        iStr = "Issue #" & Format(iIssue, "")
        AddGridTB(iMain, iStr, Windows.Media.Brushes.White, 1, 0, "Lv", 12, 2, 1, "", "")

        glSeasonW.tbdaily1.Text = ""
        glSeasonW.tbdaily2.Text = ""

        ' This replaces the white background set in DisplayReplayDaily, because DisplayRDHeader
        ' runs after it.
        glSeasonW.g_ReplayDaily.Background = New Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(250, 250, 250))

        'set title of daily replay
        'weekly header
        glSeasonW.g_ReplayDaily.RowDefinitions(1).Height = New Windows.GridLength(GetFontHeight(20))

        ' In the regular season each conference's title block is styled. Conference 2 uses
        ' tbdaily2, and every other conference reuses tbdaily1.
        If glMiscDB.Playoff = False Then
            For iD1 = 1 To (glConfDB.Count - 1)
                Dim t As TextBlock
                t = glSeasonW.tbdaily1
                If iD1 = 2 Then
                    t = glSeasonW.tbdaily2
                End If
                t.FontSize = GetFontSize(16, False)
                t.FontWeight = System.Windows.FontWeights.Bold
                t.TextAlignment = TextAlignment.Center
                t.HorizontalAlignment = HorizontalAlignment.Center
            Next
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds glTempStandings from the playoff games dated up to today. It groups games into
    ''' series by team pair, ignoring home and away, and counts each side's series wins. It then
    ''' writes one grid per round to the first column, with the leading team first and the series
    ''' length at the end.
    ''' </summary>
    Public Sub ShowPlayoff_D()
        ' PA(series, 0) and PA(series, 1) are the two teams in the order first seen. PA(series, 2)
        ' and PA(series, 3) are their series wins, and PA(series, 4) is the round. Rows 1 to 32
        ' are usable.
        Dim PA(32, 4) As Integer, iCP As Integer, a As Integer, iG As Integer, iT As Integer
        Dim iRND As Integer, d As DateTime, iTime As Integer
        Dim [iS] As Integer, iStr As String
        d = glMiscDB.dScheduleCurrent
        ' Period 1 holds games before today, period 2 holds today's games and period 3 holds the
        ' totals. Fresh objects for every team index discard any earlier standings.
        ReDim glTempStandings(glTeamsDB.Count - 1, 3)

        For iT = 1 To (glTeamsDB.Count - 1)
            glTempStandings(iT, 1) = New c_StandingsDB()
            glTempStandings(iT, 2) = New c_StandingsDB()
            glTempStandings(iT, 3) = New c_StandingsDB()
        Next

        For a = 1 To (glScheduleDB.Count - 1)
            With glScheduleDB(a)
                'date cut off
                If .Month > d.Month Then
                    Exit For
                End If
                If .Month = d.Month Then
                    If .Day > d.Day Then
                        Exit For
                    End If
                End If

                'find series
                iCP = 0
                If .Cancelled = False Then
                    'playoff stats
                    For iT = 1 To iG
                        ' The pair matches in either order, so home and away games of the same
                        ' matchup count toward one series.
                        If PA(iT, 0) = .Team(0) And PA(iT, 1) = .Team(1) Then
                            iCP = iT
                            Exit For
                        ElseIf PA(iT, 0) = .Team(1) And PA(iT, 1) = .Team(0) Then
                            iCP = iT
                            Exit For
                        End If
                    Next
                    ' An unseen pairing opens a new series and records the round of its first
                    ' game.
                    If iCP = 0 Then
                        'add to series
                        iG = iG + 1
                        PA(iG, 0) = .Team(0)
                        PA(iG, 1) = .Team(1)
                        PA(iG, 4) = .Round
                        iCP = iG
                    End If

                    'team stats
                    If .Archived = True Then
                        ' Games dated today go to period 2, and earlier games go to period 1.
                        iTime = 2
                        If .Month < d.Month Then
                            iTime = 1
                        End If
                        If .Month = d.Month Then
                            If .Day < d.Day Then
                                iTime = 1
                            End If
                        End If

                        'w/l
                        [iS] = 0
                        ' iS is the winning side: 1 when Team(1) outscored Team(0). A tied score
                        ' is credited to Team(0).
                        If .Score(0, 1) > .Score(0, 0) Then
                            [iS] = 1
                        End If
                        glTempStandings(.Team([iS]), iTime).W += 1
                        glTempStandings(.Team(1 - [iS]), iTime).l += 1
                        'team runs
                        glTempStandings(.Team(0), iTime).RW += .Score(0, 0)
                        glTempStandings(.Team(1), iTime).RW += .Score(0, 1)
                        glTempStandings(.Team(0), iTime).RL += .Score(0, 1)
                        glTempStandings(.Team(1), iTime).RL += .Score(0, 0)
                        'also set totals
                        glTempStandings(.Team([iS]), 3).W += 1
                        glTempStandings(.Team(1 - [iS]), 3).l += 1
                        glTempStandings(.Team(0), 3).RW += .Score(0, 0)
                        glTempStandings(.Team(1), 3).RW += .Score(0, 1)
                        'pct
                        glTempStandings(.Team(0), iTime).PCT = glTempStandings(.Team(0), iTime).W / (glTempStandings(.Team(0), iTime).W + glTempStandings(.Team(0), iTime).l)
                        glTempStandings(.Team(1), iTime).PCT = glTempStandings(.Team(1), iTime).W / (glTempStandings(.Team(1), iTime).W + glTempStandings(.Team(1), iTime).l)
                        'pct
                        glTempStandings(.Team(0), 3).PCT = glTempStandings(.Team(0), 3).W / (glTempStandings(.Team(0), 3).W + glTempStandings(.Team(0), 3).l)
                        glTempStandings(.Team(1), 3).PCT = glTempStandings(.Team(1), 3).W / (glTempStandings(.Team(1), 3).W + glTempStandings(.Team(1), 3).l)

                        'set series wins
                        If PA(iCP, 0) = .Team([iS]) Then
                            PA(iCP, 2) += 1
                        Else
                            PA(iCP, 3) += 1
                        End If
                    End If
                End If
            End With
        Next

        glSeasonW.stk_replaydaily1.Children.Add(AddReplayHeader("Playoff Rounds", True))
        iRND = -1
        Dim t As New Grid
        For iCP = 1 To iG
            'change header
            If PA(iCP, 4) <> iRND Then
                t = New Grid
                t.Background = New Windows.Media.SolidColorBrush(glColours.Background)
                t.Background.Opacity = 0.1
                For iT = 0 To 4
                    Dim iCol As New ColumnDefinition
                    ' Columns 0 and 2 hold team names at five star units each; the other columns
                    ' hold win counts.
                    Select Case iT
                        Case 0, 2
                            iCol.Width = New GridLength(5, GridUnitType.Star)
                    End Select
                    t.ColumnDefinitions.Add(iCol)
                Next
                t.RowDefinitions.Add(New RowDefinition)

                If glSeasonOptions.Exhibition = True Then
                    glSeasonW.stk_replaydaily1.Children.Add(AddReplayHeader("Exhibition Series", False))
                Else
                    glSeasonW.stk_replaydaily1.Children.Add(AddReplayHeader(glPlayoff.Round(PA(iCP, 4)), False))
                End If

                glSeasonW.stk_replaydaily1.Children.Add(t)
                iRND = PA(iCP, 4)
            End If
            iStr = ""
            'add row
            t.RowDefinitions.Add(New RowDefinition)

            'winner, winner wins, loser, loser wins
            If PA(iCP, 3) > PA(iCP, 2) Then
                'team2 won
                AddGridTB(t, fGetNameT(PA(iCP, 1), False), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 0, "L", 11, 1, 1, "", "")
                AddGridTB(t, Format(PA(iCP, 3), ""), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 1, "CB", 11, 1, 1, "", "")
                AddGridTB(t, fGetNameT(PA(iCP, 0), False), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 2, "L", 11, 1, 1, "", "")
                AddGridTB(t, Format(PA(iCP, 2), ""), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 3, "CB", 11, 1, 1, "", "")
            ElseIf PA(iCP, 3) < PA(iCP, 2) Then
                AddGridTB(t, fGetNameT(PA(iCP, 1), False), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 2, "L", 11, 1, 1, "", "")
                AddGridTB(t, Format(PA(iCP, 3), ""), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 3, "CB", 11, 1, 1, "", "")
                AddGridTB(t, fGetNameT(PA(iCP, 0), False), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 0, "L", 11, 1, 1, "", "")
                AddGridTB(t, Format(PA(iCP, 2), ""), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 1, "CB", 11, 1, 1, "", "")
            Else
                'tied
                If glTeamsDB(PA(iCP, 0)).Name < glTeamsDB(PA(iCP, 1)).Name Then
                    AddGridTB(t, fGetNameT(PA(iCP, 1), False), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 2, "L", 11, 1, 1, "", "")
                    AddGridTB(t, Format(PA(iCP, 3), ""), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 3, "CB", 11, 1, 1, "", "")
                    AddGridTB(t, fGetNameT(PA(iCP, 0), False), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 0, "L", 11, 1, 1, "", "")
                    AddGridTB(t, Format(PA(iCP, 2), ""), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 1, "CB", 11, 1, 1, "", "")
                Else
                    AddGridTB(t, fGetNameT(PA(iCP, 1), False), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 0, "L", 11, 1, 1, "", "")
                    AddGridTB(t, Format(PA(iCP, 3), ""), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 1, "CB", 11, 1, 1, "", "")
                    AddGridTB(t, fGetNameT(PA(iCP, 0), False), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 2, "L", 11, 1, 1, "", "")
                    AddGridTB(t, Format(PA(iCP, 2), ""), Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 3, "CB", 11, 1, 1, "", "")
                End If
            End If

            ' Exhibition seasons show the total number of scheduled games; playoffs show the
            ' series length of the round.
            If glSeasonOptions.Exhibition = True Then
                'total # in playoff
                AddGridTB(t, "(" & Trim(glScheduleDB.Count - 1) & ")", Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 5, "RI", 11, 1, 1, "", "")

            Else
                'round #
                AddGridTB(t, "(" & glPlayoff.SeriesLength(iRND) & ")", Windows.Media.Brushes.Black, t.RowDefinitions.Count - 1, 5, "RI", 11, 1, 1, "", "")
            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds regular-season standings in glTempStandings from archived games dated up to today.
    ''' Periods 1, 2 and 3 cover before today, today and the total. One stored forfeit is added on
    ''' top. Each division is then ordered for periods 1 and 3, and ShowWeeklyStandings draws the
    ''' tables.
    ''' </summary>
    Public Sub SetWeeklyStandings_D()
        Dim iT As Integer, a As Integer, iTime As Integer, d As DateTime, [iS] As Integer
        Dim iSCH() As String, iWho As Integer

        'set temp standings
        ReDim glTempStandings(glTeamsDB.Count - 1, 3)
        ' Fresh standings objects for every team in all three periods discard the figures from any
        ' earlier display.
        For iT = 1 To (glTeamsDB.Count - 1)
            glTempStandings(iT, 1) = New c_StandingsDB()
            glTempStandings(iT, 2) = New c_StandingsDB()
            glTempStandings(iT, 3) = New c_StandingsDB()
        Next

        d = glMiscDB.dScheduleCurrent
        For a = 1 To (glScheduleDB.Count - 1)
            With glScheduleDB(a)

                If .Archived = True Then
                    Dim jk As Boolean = True
                    ' With a split schedule of fewer than 1400 games, once the current month is
                    ' past July, games before August are left out, so the standings cover only the
                    ' second half.
                    If glSeasonOptions.SplitSchedule = True Then
                        If glScheduleDB.Count - 1 < 1400 Then
                            'dont show g/t for first half
                            If d.Month > 7 Then
                                If .Month < 8 Then
                                    jk = False
                                End If
                            End If
                        End If
                    End If

                    If jk = True Then
                        'set splitweek
                        iTime = 2
                        If .Month < d.Month Then
                            iTime = 1
                        End If
                        If .Month = d.Month Then
                            If .Day < d.Day Then
                                iTime = 1
                            End If
                        End If

                        'only count current or last - don't include future games
                        If .Month > d.Month Then
                            Exit For
                        End If
                        If .Month = d.Month Then
                            If .Day > d.Day Then
                                Exit For
                            End If
                        End If

                        'w/l
                        [iS] = 0
                        ' A tied score is credited as a win to Team(0).
                        If .Score(0, 1) > .Score(0, 0) Then
                            [iS] = 1
                        End If
                        glTempStandings(.Team([iS]), iTime).W += 1
                        glTempStandings(.Team(1 - [iS]), iTime).l += 1
                        'team runs
                        glTempStandings(.Team(0), iTime).RW += .Score(0, 0)
                        glTempStandings(.Team(1), iTime).RW += .Score(0, 1)
                        glTempStandings(.Team(0), iTime).RL += .Score(0, 1)
                        glTempStandings(.Team(1), iTime).RL += .Score(0, 0)
                        'also set totals
                        glTempStandings(.Team([iS]), 3).W += 1
                        glTempStandings(.Team(1 - [iS]), 3).l += 1
                        glTempStandings(.Team(0), 3).RW += .Score(0, 0)
                        glTempStandings(.Team(1), 3).RW += .Score(0, 1)
                        'pct
                        glTempStandings(.Team(0), iTime).PCT = glTempStandings(.Team(0), iTime).W / (glTempStandings(.Team(0), iTime).W + glTempStandings(.Team(0), iTime).l)
                        glTempStandings(.Team(1), iTime).PCT = glTempStandings(.Team(1), iTime).W / (glTempStandings(.Team(1), iTime).W + glTempStandings(.Team(1), iTime).l)
                        'also set totals
                        glTempStandings(.Team(0), 3).PCT = glTempStandings(.Team(0), 3).W / (glTempStandings(.Team(0), 3).W + glTempStandings(.Team(0), 3).l)
                        glTempStandings(.Team(1), 3).PCT = glTempStandings(.Team(1), 3).W / (glTempStandings(.Team(1), 3).W + glTempStandings(.Team(1), 3).l)

                        'forfeit
                        iSCH = Split(glSeasonOptions.ForFeit, ":")
                        If a = Val(iSCH(0)) Then
                            'winner=iteam3 loser=1 iteam2
                            glTempStandings(iSCH(3), iTime).W += 1
                            iWho = iSCH(1)
                            If iSCH(1) = iSCH(3) Then
                                iWho = iSCH(2)
                            End If
                            glTempStandings(iWho, iTime).l += 1
                            'total record
                            glTempStandings(iSCH(3), 3).W += 1
                            glTempStandings(iWho, 3).l += 1

                            'set pct
                            glTempStandings(iSCH(3), iTime).PCT = glTempStandings(iSCH(3), iTime).W / (glTempStandings(iSCH(3), iTime).W + glTempStandings(iSCH(3), iTime).l)
                            glTempStandings(iWho, iTime).PCT = glTempStandings(iWho, iTime).W / (glTempStandings(iWho, iTime).W + glTempStandings(iWho, iTime).l)
                            'also set totals
                            glTempStandings(iSCH(3), 3).PCT = glTempStandings(iSCH(3), 3).W / (glTempStandings(iSCH(3), 3).W + glTempStandings(iSCH(3), 3).l)
                            glTempStandings(iWho, 3).PCT = glTempStandings(iWho, 3).W / (glTempStandings(iWho, 3).W + glTempStandings(iWho, 3).l)
                        End If
                    End If
                End If

            End With
        Next

        ' Each division is ordered for period 1 (before today) and period 3 (total); period 2 is
        ' not ordered.
        For iT = 1 To (glDivDB.Count - 1)
            SortDiv_Display(iT, 1)
            SortDiv_Display(iT, 3)
        Next

        'display
        ShowWeeklyStandings()
    End Sub

    ''' <summary>
    ''' Orders one division's teams by winning percentage, breaking ties with fewer losses. It then
    ''' writes DivPos, GB, GBAhead and Elim into glTempStandings(team, iWhich) for the chosen
    ''' period.
    ''' </summary>
    Public Sub SortDiv_Display(ByVal iDiv As Integer, ByVal iWhich As Integer)
        Dim iDT() As Integer, iTE As Integer, iTE2 As Integer, iC As Integer, iCH As Boolean
        Dim iGB As Integer, iMax As Integer
        iTE = 0
        iCH = False
        iMax = 0
        ' iMax is the largest scheduled game count of any team, and it is used for elimination
        ' numbers below.
        For iC = 1 To (glTeamsDB.Count - 1)
            If glTeamGamesDB(iC).Games(0) > iMax Then
                iMax = glTeamGamesDB(iC).Games(0)
            End If
        Next
        ReDim iDT(0)
        ' iDT(1..iTE) collects the division's team indexes; slot 0 is unused.
        For iC = 1 To (glTeamsDB.Count - 1)
            If glTeamsDB(iC).Div = iDiv Then
                'add to array
                iTE = (iTE + 1)
                ReDim Preserve iDT(iTE)
                iDT(iTE) = iC
            End If
        Next


        ' Bubble sort, repeated until a pass makes no swap. A team moves up when its percentage is
        ' higher, or when the percentages are equal and it has fewer losses.
        Do
            iCH = True
            For iC = 1 To (iTE - 1)
                Dim iCH2 As Boolean = False
                'sort criteria - pct
                If glTempStandings(iDT(iC), iWhich).PCT < glTempStandings(iDT(iC + 1), iWhich).PCT Then
                    iCH2 = True
                End If
                'next test - if pct the same check # of losses lowest first
                If glTempStandings(iDT(iC), iWhich).PCT = glTempStandings(iDT(iC + 1), iWhich).PCT Then
                    If glTempStandings(iDT(iC), iWhich).l > glTempStandings(iDT(iC + 1), iWhich).l Then
                        iCH2 = True
                    End If
                End If

                If iCH2 = True Then
                    iCH = False
                    iTE2 = iDT(iC)
                    iDT(iC) = iDT(iC + 1)
                    iDT(iC + 1) = iTE2
                End If
            Next
        Loop Until iCH = True

        ' iGB becomes the best wins-minus-losses margin in the division, starting from a floor of
        ' -50.
        iGB = -50
        'find first place contender
        For iC = 1 To iTE
            If (glTempStandings(iDT(iC), iWhich).W - glTempStandings(iDT(iC), iWhich).l) > iGB Then
                iGB = (glTempStandings(iDT(iC), iWhich).W - glTempStandings(iDT(iC), iWhich).l)
            End If
        Next
        Dim iW As Integer = 0, il As Integer = 0
        For iC = 1 To iTE
            glTempStandings(iDT(iC), iWhich).DivPos = iC
            If iC = 1 Then
                iW = glTempStandings(iDT(iC), iWhich).W
                il = glTempStandings(iDT(iC), iWhich).l
                ' GB is half the gap to the best margin. For example, a best margin of 30-20 (+10)
                ' and a record of 27-23 (+4) give 3. The first-place team can show a positive GB:
                ' a 10-5 leader trailing a 20-12 team's margin of +8 gets 1.5.
                glTempStandings(iDT(iC), iWhich).GB = (iGB - (glTempStandings(iDT(iC), iWhich).W - glTempStandings(iDT(iC), iWhich).l)) / 2
                glTempStandings(iDT(iC), iWhich).GBAhead = 0
                'first place calculations
                glTempStandings(iDT(iC), iWhich).Elim = 0
            Else
                glTempStandings(iDT(iC), iWhich).GB = (iGB - (glTempStandings(iDT(iC), iWhich).W - glTempStandings(iDT(iC), iWhich).l)) / 2
                glTempStandings(iDT(iC), iWhich).GBAhead = 0
                If iC = 2 Then
                    ' The leader's GBAhead is the negated GB of the second-placed team.
                    glTempStandings(iDT(1), iWhich).GBAhead = -glTempStandings(iDT(iC), iWhich).GB
                End If
                ' Elim = iMax + 1 - (own losses + leader's wins). For example, iMax 162, a leader
                ' with 90 wins and 60 own losses give 13.
                glTempStandings(iDT(iC), iWhich).Elim = iMax + 1 - (glTempStandings(iDT(iC), iWhich).l + iW)
            End If
        Next
        'first place tied with second - use second's elim
        If iTE > 1 Then
            ' When the top two share a percentage, the leader takes the second team's elimination
            ' number.
            If glTempStandings(iDT(1), iWhich).PCT = glTempStandings(iDT(2), iWhich).PCT Then
                glTempStandings(iDT(1), iWhich).Elim = glTempStandings(iDT(2), iWhich).Elim
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the wild-card table for one conference in glWC. It includes every team that is not
    ''' first in its division by total record, orders them by percentage and then by fewer losses,
    ''' and stores the team in Data(0), games back in Data(1) and the elimination number in Data(2).
    ''' </summary>
    Public Sub SortWildCard_D(ByVal sConf As Object)
        ' glWC is refilled with one entry per team plus slot 0, so glWC(iC) is valid for every
        ' position up to the team count.
        glWC.Clear()
        glWC.Add(New c_Stats1_COL(2))
        Dim iMax As Integer = 0, iI() As Integer, iT As Integer
        Dim iD2 As Integer, iC As Integer, iCH2 As Boolean, iD3 As Boolean

        'find max games
        For iC = 1 To (glTeamsDB.Count - 1)
            glWC.Add(New c_Stats1_COL(2))
            If glTeamGamesDB(iC).Games(0) > iMax Then
                iMax = glTeamGamesDB(iC).Games(0)
            End If
        Next

        'find teams not in the div winner spot
        ReDim iI(0)
        For iD1 = 1 To (glTeamsDB.Count - 1)
            If glTeamsDB(iD1).Conf = sConf Then
                ' This uses DivPos for period 3, so SortDiv_Display must already have run for
                ' every division.
                If glTempStandings(iD1, 3).DivPos <> 1 Then
                    iT = (iT + 1)
                    ReDim Preserve iI(iT)
                    iI(iT) = iD1
                End If
            End If
        Next

        'sort criteria - pct
        Do
            iD3 = True
            For iC = 1 To (iT - 1)
                iCH2 = False
                If glTempStandings(iI(iC), 3).PCT < glTempStandings(iI(iC + 1), 3).PCT Then
                    iCH2 = True
                End If
                'next test - if pct the same check # of losses lowest first
                If glTempStandings(iI(iC), 3).PCT = glTempStandings(iI(iC + 1), 3).PCT Then
                    If glTempStandings(iI(iC), 3).l > glTempStandings(iI(iC + 1), 3).l Then
                        iCH2 = True
                    End If
                End If

                If iCH2 = True Then
                    iD3 = False
                    iD2 = iI(iC)
                    iI(iC) = iI(iC + 1)
                    iI(iC + 1) = iD2
                End If
            Next
        Loop Until iD3 = True

        'set gb
        Dim iGB As Integer = -50
        'find first place contender
        For iC = 1 To iT
            If (glTempStandings(iI(iC), 3).W - glTempStandings(iI(iC), 3).l) > iGB Then
                iGB = (glTempStandings(iI(iC), 3).W - glTempStandings(iI(iC), 3).l)
            End If
        Next
        Dim iW As Integer = 0, il As Integer = 0
        For iC = 1 To iT
            glWC(iC).Data(0) = iI(iC)
            If iC = 1 Then
                iW = glTempStandings(iI(iC), 3).W
                il = glTempStandings(iI(iC), 3).l
                ' Games back is half the gap to the best wins-minus-losses margin among the
                ' non-leaders, the same formula as the division GB.
                glWC(iC).Data(1) = (iGB - (glTempStandings(iI(iC), 3).W - glTempStandings(iI(iC), 3).l)) / 2
                glWC(iC).Data(2) = 0
            Else
                glWC(iC).Data(1) = (iGB - (glTempStandings(iI(iC), 3).W - glTempStandings(iI(iC), 3).l)) / 2
                ' The elimination number uses the top wild-card team's wins; for example, iMax
                ' 162, leader 85 wins and own losses 70 give 8.
                glWC(iC).Data(2) = iMax + 1 - (glTempStandings(iI(iC), 3).l + iW)
            End If
        Next

    End Sub

    ''' <summary>
    ''' For each conference, the wild-card table is built first and that conference's divisions are
    ''' drawn next. glWC is overwritten per conference, so each division reads its own conference's
    ''' values.
    ''' </summary>
    Public Sub ShowWeeklyStandings()
        For iD3 = 1 To (glConfDB.Count - 1)
            SortWildCard_D(iD3)
            For iD4 = 1 To (glDivDB.Count - 1)
                If glDivDB(iD4).Conf = iD3 Then
                    ShowDiv_Weekly(iD4)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws one division's standings table, using total-period figures, in the first column for
    ''' conference 1 and in the fifth for the others. The title carries the division and half-season
    ''' labels.
    ''' </summary>
    Public Sub ShowDiv_Weekly(ByVal iDiv As Integer)
        Dim iCol As Integer, iTeams As Integer, iRows As Integer, iT As Integer
        Dim iStr As String, sConf As String = ""

        sConf = glConfDB(glDivDB(iDiv).Conf).Name
        ' The division name is appended only when its short name differs from the conference's, so
        ' a conference with a single division shows just the conference name.
        If glConfDB(glDivDB(iDiv).Conf).sName <> glDivDB(iDiv).sName Then
            sConf = sConf & " " & Trim(glDivDB(iDiv).Name)
        End If
        ' Uses the same split-schedule test as SetWeeklyStandings_D to label the table as the
        ' first or second half.
        If glSeasonOptions.SplitSchedule = True Then
            If glScheduleDB.Count - 1 < 1400 Then
                'split season halves
                If glMiscDB.dScheduleCurrent.Month > 7 Then
                    sConf = sConf & " 2nd Half"
                Else
                    sConf = sConf & " 1st Half"
                End If
            End If
        End If
        If glDivDB(iDiv).Conf = 1 Then
            glSeasonW.stk_replaydaily1.Children.Add(AddConfHeader(sConf, 1))
        Else
            glSeasonW.stk_replaydaily5.Children.Add(AddConfHeader(sConf, 2))
        End If

        ' iColNo is the last column index. It is 4 to include the wild-card column, or 3 when the
        ' wild card is hidden.
        Dim iColNo As Integer = 4
        If glSeasonOptions.ShowWC = False Then
            iColNo = 3
        End If
        Dim g As New Grid
        g.Background = mGridColor
        ' The grey brush set just before is replaced by the division's conference colour at 10%
        ' opacity.
        g.Background = New Windows.Media.SolidColorBrush(mConfCol(glDivDB(iDiv).Conf))
        g.Background.Opacity = 0.1
        For iCol = 0 To iColNo
            Dim cd As New ColumnDefinition
            Select Case iCol
                Case 0
                    cd.Width = New GridLength(4, GridUnitType.Star)
                Case Else
                    cd.Width = New GridLength(1, GridUnitType.Star)
            End Select
            g.ColumnDefinitions.Add(cd)
        Next
        g.RowDefinitions.Add(New RowDefinition)
        g.Margin = New Windows.Thickness(0, 0, 0, fGetMargin(15))
        'add row headers
        Dim [iN]() As String
        ' Header labels are taken from this list by column index, so "WC" is dropped when iColNo
        ' is 3.
        [iN] = Split("Team*W*L*GB*WC", "*")
        Dim jkl As String
        For iCol = 0 To iColNo
            jkl = "BR"
            If iCol = 0 Then
                jkl = "LB"
            End If
            AddGridTB(g, [iN](iCol), Windows.Media.Brushes.Black, 0, iCol, jkl, 10, 1, 1, "", "")
        Next

        'add teams
        Dim iTeams2() As Integer
        ' Teams are placed by their total-period DivPos, so the rows come out in sorted order
        ' without another sort.
        ReDim iTeams2(50)
        For iTeam = 1 To (glTeamsDB.Count - 1)
            If glTeamsDB(iTeam).Div = iDiv Then
                iTeams = iTeams + 1
                iTeams2(glTempStandings(iTeam, 3).DivPos) = iTeam
            End If
        Next

        iStr = ""
        For iRows = 1 To iTeams
            g.RowDefinitions.Add(New RowDefinition)

            For iCol = 0 To iColNo
                Dim iDrs As c_StandingsDB
                iDrs = glTempStandings(iTeams2(iRows), 3)
                Select Case iCol
                    Case 0
                        sConf = Trim(fGetNameT(iTeams2(iRows), False))
                        'set roster link
                        iStr = "1:" & Right("0000" & Format(iTeams2(iRows), ""), 4)
                    Case 1
                        sConf = Format(iDrs.W, "")
                    Case 2
                        sConf = Format(iDrs.l, "")
                    Case 3
                        ' GB of 0 shows "--". Otherwise a fractional value shows its integer part
                        ' plus ".5"; for example, 3.5 shows "3.5".
                        If iDrs.GB = 0 Then
                            sConf = "--"
                        ElseIf iDrs.GB = 0.5 Then
                            sConf = "0.5"
                        ElseIf Int(iDrs.GB) <> iDrs.GB Then
                            sConf = Format(Int(iDrs.GB), "") & ".5"
                        Else
                            sConf = Format(iDrs.GB, "")
                        End If
                    Case 4
                        'wildcard
                        sConf = ""
                        ' Division leaders have no wild-card entry, so their WC cell stays blank.
                        For iT = 1 To (glWC.Count - 1)
                            If glWC(iT).Data(0) = iTeams2(iRows) Then
                                If glWC(iT).Data(1) = 0 Then
                                    sConf = "--"
                                ElseIf glWC(iT).Data(1) = 0.5 Then
                                    sConf = "0.5"
                                ElseIf Int(glWC(iT).Data(1)) <> glWC(iT).Data(1) Then
                                    sConf = Format(Int(glWC(iT).Data(1)), "") & ".5"
                                Else
                                    sConf = Format(glWC(iT).Data(1), "")
                                End If
                                Exit For
                            End If
                        Next
                End Select
                iDrs = Nothing
                jkl = "R"
                If iCol = 0 Then
                    jkl = "LY"
                    AddGridTB(g, sConf, glData.LinkBrush, g.RowDefinitions.Count - 1, iCol, jkl, 10, 1, 1, iStr, "")
                Else
                    AddGridTB(g, sConf, Windows.Media.Brushes.Black, g.RowDefinitions.Count - 1, iCol, jkl, 10, 1, 1, iStr, "")
                End If
            Next
        Next

        If glDivDB(iDiv).Conf = 1 Then
            glSeasonW.stk_replaydaily1.Children.Add(g)
        Else
            glSeasonW.stk_replaydaily5.Children.Add(g)
        End If
    End Sub

    ''' <summary>
    ''' Returns a full-width banner in the conference colour with centred white text. iConf must be
    ''' 1 or 2, the only colour slots that exist.
    ''' </summary>
    Public Function AddConfHeader(ByVal text As String, ByVal iConf As Integer) As Border
        Dim catdr As New Border()
        Dim catgrd As New Grid()
        With catdr
            .Background = New Windows.Media.SolidColorBrush(mConfCol(iConf))
            .Background.Opacity = 1
            .BorderThickness = New Windows.Thickness(0)
            .HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch
            .VerticalAlignment = System.Windows.VerticalAlignment.Stretch
            .Child = catgrd
        End With
        AddGridTB(catgrd, text, Windows.Media.Brushes.White, 0, 0, "CB", 12, 1, 1, "", "")
        Return catdr
    End Function

    ''' <summary>
    ''' Returns a full-width banner in the application background colour with centred white text.
    ''' bMargin adds a bottom gap below it.
    ''' </summary>
    Public Function AddReplayHeader(ByVal text As String, Optional ByVal bMargin As Boolean = False) As Border
        Dim catdr As New Border()
        Dim catgrd As New Grid()
        With catdr
            .Background = New Windows.Media.SolidColorBrush(glColours.Background)
            .Background.Opacity = 1
            .BorderThickness = New Windows.Thickness(0)
            If bMargin = True Then
                .Margin = New Windows.Thickness(0, 0, 0, fGetMargin(8))
            End If
            .HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch
            .VerticalAlignment = System.Windows.VerticalAlignment.Stretch
            .Child = catgrd
        End With
        AddGridTB(catgrd, text, Windows.Media.Brushes.White, 0, 0, "CB", 12, 1, 1, "", "")
        Return catdr
    End Function

    ''' <summary>
    ''' Appends a bold upper-case caption to the given stack. It is used for each leader category
    ''' name.
    ''' </summary>
    Public Sub AddRDTB(ByVal stk As StackPanel, ByVal text As String)
        Dim ftb As TextBlock = HighlightTB()
        ftb.Margin = New Thickness(0)
        ftb.FontWeight = FontWeights.Bold
        ftb.HorizontalAlignment = HorizontalAlignment.Left
        ftb.VerticalAlignment = VerticalAlignment.Bottom
        ftb.Text = UCase(text)
        ftb.FontSize = GetFontSize(10, False)
        stk.Children.Add(ftb)
    End Sub

    ''' <summary>
    ''' Shows month-to-date batting leaders for one conference: the top five averages among batters
    ''' above a games threshold, and the top five home-run hitters. Each list appears in its own
    ''' grid under a "Hot in &lt;month&gt;" header.
    ''' </summary>
    Public Sub Show_HotHitters_D(ByVal sConf As Integer)
        Dim d As DateTime, iHR() As Single, iHot As Integer, iB1 As Integer, iStr As String, iB2 As Integer
        Dim [iS] As String, iSort As Integer, iGC As Integer

        ' A fresh report object is set to weekly mode and filtered to the conference before
        ' GetBatStats reads it.
        glRep = New c_Rep
        glRep.Weekly = True

        glRep.TeamF = sConf
        d = glMiscDB.dScheduleCurrent

        If glConfDB.Count = 2 Then
            glSeasonW.stk_replaydaily4.Children.Add(AddConfHeader("Hot in " & fGetMonth(d.Month), sConf))
        ElseIf sConf = 1 Then
            glSeasonW.stk_replaydaily2.Children.Add(AddConfHeader("Hot in " & fGetMonth(d.Month), sConf))
        Else
            glSeasonW.stk_replaydaily4.Children.Add(AddConfHeader("Hot in " & fGetMonth(d.Month), sConf))
        End If

        ' glWeek.Dates row 0 holds the month and row 1 the day; column 0 is the start and column 1
        ' the end. This sets the range from the first of the current month to today, replacing the
        ' range Show_BatStat_D used.
        ReDim glWeek.Dates(50, 4)
        glWeek.Dates(0, 0) = d.Month
        glWeek.Dates(1, 0) = 1

        glWeek.Dates(0, 1) = d.Month
        glWeek.Dates(1, 1) = d.Day

        Dim g As New Grid
        g.Background = mGridColor
        g.Background = New Windows.Media.SolidColorBrush(mConfCol(sConf))
        g.Background.Opacity = 0.1
        For iB1 = 0 To 2
            Dim cd As New ColumnDefinition
            Select Case iB1
                Case 0
                    cd.Width = New GridLength(4, GridUnitType.Star)
                Case Else
                    cd.Width = New GridLength(1, GridUnitType.Star)
            End Select
            g.ColumnDefinitions.Add(cd)
        Next
        g.RowDefinitions.Add(New RowDefinition)
        g.Margin = New Windows.Thickness(0, 0, 0, fGetMargin(8))
        'find total games played
        For iB2 = 1 To (glScheduleDB.Count - 1)
            If glScheduleDB(iB2).Month = d.Month Then
                If glScheduleDB(iB2).Day <= d.Day Then
                    If glScheduleDB(iB2).Archived = True Then
                        iHot = (iHot + 1)
                    End If
                End If
            End If
            If glScheduleDB(iB2).Month > d.Month Then
                Exit For
            End If
        Next
        ' Dividing the game count by the number of teams gives the qualifying base. For example,
        ' 150 games and 30 teams give 5, so 3 * 5 = 15 is required in Data(25), with a floor of 4.
        iHot = (iHot / (glTeamsDB.Count - 1))
        'display batting
        GetBatStats()
        ' A count of 1 means no batter rows, so nothing is added after the header.
        If glSplitStats.Count = 1 Then
            Exit Sub
        End If
        'get ready to sort
        ReDim iHR(5)
        iGC = Math.Round(3 * iHot, 0)
        If iGC < 4 Then
            iGC = 4
        End If
        For iB1 = 1 To (glSplitStats.Count - 1)
            If glSplitStats(iB1).Data(25) >= iGC Then
                'assume sort desc
                For iB2 = 5 To 1 Step -1
                    If glSplitStats(iB1).Data(15) > glSplitStats(iHR(iB2)).Data(15) Or iHR(iB2) = 0 Then
                        If iB2 = 5 Then
                            iHR(5) = iB1
                        Else
                            iHR(iB2 + 1) = iHR(iB2)
                            iHR(iB2) = iB1
                        End If
                    End If
                Next
            End If
        Next

        'find # of batters to list
        iSort = 0
        ' Counts the filled slots so that only real batters get rows.
        For iB2 = 1 To 5
            If iHR(iB2) > 0 Then
                iSort = (iSort + 1)
            End If
        Next
        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, "Batter", Windows.Media.Brushes.Black, g.RowDefinitions.Count - 1, 0, "LB", 10, 1, 1, "", "")
        AddGridTB(g, "Avg", Windows.Media.Brushes.Black, g.RowDefinitions.Count - 1, 1, "RB", 10, 1, 1, "", "")
        AddGridTB(g, "H-AB", Windows.Media.Brushes.Black, g.RowDefinitions.Count - 1, 2, "RB", 10, 1, 1, "", "")
        'add lines
        For iB1 = 1 To iSort
            g.RowDefinitions.Add(New RowDefinition)

            ' The name is followed by the batter's team short names from Data(36) to Data(40),
            ' joined with slashes.
            iStr = fGetFullName(glSplitStats(iHR(iB1)).Data(1))
            [iS] = ""
            For iB2 = 36 To 40
                With glSplitStats(iHR(iB1))
                    If .Data(iB2) > 0 Then
                        If [iS] = "" Then
                            [iS] = fGetSNameT(.Data(iB2), False)
                        Else
                            [iS] = [iS] & "/" & fGetSNameT(.Data(iB2), False)
                        End If
                    End If
                End With
            Next
            iStr = iStr & " " & [iS]
            ' The batter's link tag is "1:" plus the four-digit player id from Data(1).
            AddGridTB(g, iStr, glData.LinkBrush, g.RowDefinitions.Count - 1, 0, "LZ", 10, 1, 1, "1:" & Right("0000" & Format(glSplitStats(iHR(iB1)).Data(1), ""), 4), "")

            AddGridTB(g, Format(glSplitStats(iHR(iB1)).Data(15), "#.000"), Windows.Media.Brushes.Black, g.RowDefinitions.Count - 1, 1, "R", 10, 1, 1, "", "")

            ' Hits (Data(6)) and at-bats (Data(4)) are shown as "H-AB".
            AddGridTB(g, Format(glSplitStats(iHR(iB1)).Data(6), "") & "-" & Format(glSplitStats(iHR(iB1)).Data(4), ""), Windows.Media.Brushes.Black, g.RowDefinitions.Count - 1, 2, "R", 10, 1, 1, "", "")
        Next

        If glConfDB.Count = 2 Then
            glSeasonW.stk_replaydaily4.Children.Add(g)
        ElseIf sConf = 1 Then
            glSeasonW.stk_replaydaily2.Children.Add(g)
        Else
            glSeasonW.stk_replaydaily4.Children.Add(g)
        End If

        'hr
        g = New Grid
        g.Background = New Windows.Media.SolidColorBrush(mConfCol(sConf))
        g.Background.Opacity = 0.1
        For iB1 = 0 To 2
            Dim cd As New ColumnDefinition
            Select Case iB1
                Case 0
                    cd.Width = New GridLength(4, GridUnitType.Star)
                Case Else
                    cd.Width = New GridLength(1, GridUnitType.Star)
            End Select
            g.ColumnDefinitions.Add(cd)
        Next
        g.RowDefinitions.Add(New RowDefinition)
        g.Margin = New Windows.Thickness(0, 0, 0, fGetMargin(8))
        'sort criteria = most hr
        ReDim iHR(5)
        ' The home-run list uses the same top-five insertion on Data(9), with no games threshold.
        For iB1 = 1 To (glSplitStats.Count - 1)
            For iB2 = 5 To 1 Step -1
                If glSplitStats(iB1).Data(9) > glSplitStats(iHR(iB2)).Data(9) Or iHR(iB2) = 0 Then
                    If iB2 = 5 Then
                        iHR(5) = iB1
                    Else
                        iHR(iB2 + 1) = iHR(iB2)
                        iHR(iB2) = iB1
                    End If
                End If
            Next
        Next
        'find # of batters to list
        iSort = 0
        For iB2 = 1 To 5
            If iHR(iB2) > 0 Then
                iSort = (iSort + 1)
            End If
        Next
        g.RowDefinitions.Add(New RowDefinition)

        AddGridTB(g, "Batter", Windows.Media.Brushes.Black, g.RowDefinitions.Count - 1, 0, "LB", 10, 1, 1, "", "")
        ' The HR count sits in column 2, so column 1 stays empty in this grid.
        AddGridTB(g, "HR", Windows.Media.Brushes.Black, g.RowDefinitions.Count - 1, 2, "RB", 10, 1, 1, "", "")

        'name
        For iB1 = 1 To iSort
            g.RowDefinitions.Add(New RowDefinition)

            iStr = fGetFullName(glSplitStats(iHR(iB1)).Data(1))
            [iS] = ""
            For iB2 = 36 To 40
                With glSplitStats(iHR(iB1))
                    If .Data(iB2) > 0 Then
                        If [iS] = "" Then
                            [iS] = fGetSNameT(.Data(iB2), False)
                        Else
                            [iS] = [iS] & "/" & fGetSNameT(.Data(iB2), False)
                        End If
                    End If
                End With
            Next
            iStr = iStr & " " & [iS]
            AddGridTB(g, iStr, glData.LinkBrush, g.RowDefinitions.Count - 1, 0, "LZ", 10, 1, 1, "1:" & Right("0000" & Format(glSplitStats(iHR(iB1)).Data(1), ""), 4), "")

            AddGridTB(g, Format(glSplitStats(iHR(iB1)).Data(9), ""), Windows.Media.Brushes.Black, g.RowDefinitions.Count - 1, 2, "R", 10, 1, 1, "", "")
        Next

        If glConfDB.Count = 2 Then
            glSeasonW.stk_replaydaily4.Children.Add(g)
        ElseIf sConf = 1 Then
            glSeasonW.stk_replaydaily2.Children.Add(g)
        Else
            glSeasonW.stk_replaydaily4.Children.Add(g)
        End If
    End Sub

    ''' <summary>
    ''' Shows season-to-date leaders for each conference: the top two in batting average (field 15),
    ''' home runs (field 9) and RBI (field 10). It then calls Show_PitchStat_D.
    ''' </summary>
    Public Sub Show_BatStat_D()
        'SET CAT GRID
        Dim iHR(3) As Integer, iG As Integer, iB1 As Integer, iStr As String
        Dim iB2 As Integer, iS2 As String, iMC As Integer, iGCD As Integer, iSort As Integer
        Dim iGC As Integer
        Dim d As Grid

        glRep = New c_Rep
        glRep.Weekly = True

        ' The date range runs from the first day of the first month through today.
        glWeek.Dates(0, 0) = 1
        glWeek.Dates(1, 0) = 1

        With glMiscDB.dScheduleCurrent
            'assume date = last game played
            glWeek.Dates(0, 1) = .Month
            glWeek.Dates(1, 1) = .Day
        End With

        'run for each conf
        For iG = 1 To glConfDB.Count - 1
            glRep.TeamF = iG
            GetBatStats()
            ' With no batter rows for a conference, the whole method returns at once, skipping the
            ' remaining conferences and the pitching leaders.
            If glSplitStats.Count = 1 Then
                Exit Sub
            End If

            'show caption  - batting leaders
            If glConfDB.Count = 2 Then
                glSeasonW.stk_replaydaily5.Children.Add(AddConfHeader("Batting Leaders", iG))
            ElseIf iG = 1 Then
                glSeasonW.stk_replaydaily2.Children.Add(AddConfHeader("Batting Leaders", iG))
            Else
                glSeasonW.stk_replaydaily4.Children.Add(AddConfHeader("Batting Leaders", iG))
            End If

            For iB1 = 1 To 3

                iStr = ""
                Select Case iB1
                    Case 1
                        'batavg
                        glRep.Sort = 15
                        iStr = "Batting Average"
                    Case 2
                        'hr
                        iStr = "Home Runs"
                        glRep.Sort = 9
                    Case 3
                        'rbi
                        iStr = "Runs Batted In"
                        glRep.Sort = 10
                End Select

                If glConfDB.Count = 2 Then
                    AddRDTB(glSeasonW.stk_replaydaily5, iStr)
                ElseIf iG = 1 Then
                    AddRDTB(glSeasonW.stk_replaydaily2, iStr)
                Else
                    AddRDTB(glSeasonW.stk_replaydaily4, iStr)
                End If


                ' Slots 1 and 2 hold the two leaders; 0 marks an empty slot.
                ReDim iHR(2)
                'find top batters for the sort
                For iB2 = 1 To (glSplitStats.Count - 1)
                    ' For batting average, the qualifier is 3.1 times the average total games
                    ' (wins, losses and ties from period 3) of the batter's teams. For example,
                    ' one team at 40-30 requires 217 in Data(25); two teams at 70 and 72 games
                    ' require 220.
                    If iB1 = 1 Then
                        'avg gets adj qual
                        iMC = 0
                        iGCD = 0
                        For [iS] = 36 To 40
                            If glSplitStats(iB2).Data([iS]) > 0 Then
                                iMC = (iMC + 1)
                                iGCD += glTempStandings(glSplitStats(iB2).Data([iS]), 3).W
                                iGCD += glTempStandings(glSplitStats(iB2).Data([iS]), 3).L
                                iGCD += glTempStandings(glSplitStats(iB2).Data([iS]), 3).T
                            End If
                        Next
                        iGC = iGCD * 3.1 / iMC
                    ElseIf iB1 = 2 Or iB1 = 3 Then
                        iGC = 0
                    End If
                    If glSplitStats(iB2).Data(25) >= iGC Then
                        ' Same insertion as in the hot-hitter lists, over two slots, keyed on the
                        ' field in glRep.Sort.
                        For iB3 = 2 To 1 Step -1
                            'sort descending 
                            If glSplitStats(iB2).Data(glRep.Sort) > glSplitStats(iHR(iB3)).Data(glRep.Sort) Or iHR(iB3) = 0 Then
                                If iB3 = 2 Then
                                    iHR(2) = iB2
                                Else
                                    iHR(iB3 + 1) = iHR(iB3)
                                    iHR(iB3) = iB2
                                End If
                            End If
                        Next
                    End If
                Next

                'find # of batters to list
                iSort = 0
                For iB2 = 1 To 2
                    If iHR(iB2) > 0 Then
                        iSort = (iSort + 1)
                    End If
                Next
                d = New Grid
                d.Background = mGridColor
                d.Background = New Windows.Media.SolidColorBrush(mConfCol(iG))
                d.Background.Opacity = 0.1
                If glConfDB.Count = 2 Then
                    glSeasonW.stk_replaydaily5.Children.Add(d)
                ElseIf iG = 1 Then
                    glSeasonW.stk_replaydaily2.Children.Add(d)
                Else
                    glSeasonW.stk_replaydaily4.Children.Add(d)
                End If

                d.Margin = New Windows.Thickness(0, 0, 0, fGetMargin(8))
                d.ColumnDefinitions.Add(New ColumnDefinition)
                d.ColumnDefinitions.Add(New ColumnDefinition)
                d.ColumnDefinitions(0).Width = New GridLength(4, GridUnitType.Star)
                'name
                For iB2 = 1 To iSort
                    d.RowDefinitions.Add(New RowDefinition)

                    iStr = fGetFullName(glSplitStats(iHR(iB2)).Data(1))
                    iS2 = ""
                    For iMC = 36 To 40
                        If glSplitStats(iHR(iB2)).Data(iMC) > 0 Then
                            If iS2 = "" Then
                                iS2 = fGetSNameT(glSplitStats(iHR(iB2)).Data(iMC), False)
                            Else
                                iS2 = iS2 & "/" & fGetSNameT(glSplitStats(iHR(iB2)).Data(iMC), False)
                            End If
                        End If
                    Next
                    iStr = iStr & " " & iS2
                    AddGridTB(d, iStr, glData.LinkBrush, d.RowDefinitions.Count - 1, 0, "LZ", 10, 1, 1, "1:" & Right("0000" & Format(glSplitStats(iHR(iB2)).Data(1), ""), 4), "")

                    ' Average is formatted to three decimals, for example ".313"; counting stats
                    ' are shown as whole numbers.
                    If glRep.Sort = 15 Then
                        AddGridTB(d, Format(glSplitStats(iHR(iB2)).Data(glRep.Sort), "#.000"), Windows.Media.Brushes.Black, d.RowDefinitions.Count - 1, 1, "R", 10, 1, 1, "", "")
                    Else
                        AddGridTB(d, Format(glSplitStats(iHR(iB2)).Data(glRep.Sort), ""), Windows.Media.Brushes.Black, d.RowDefinitions.Count - 1, 1, "R", 10, 1, 1, "", "")
                    End If

                Next

            Next
        Next

        glRep.Weekly = False

        Show_PitchStat_D()

    End Sub

    ''' <summary>
    ''' Shows season-to-date pitching leaders for each conference: the top two in ERA (field 22,
    ''' lowest first), strikeouts (field 18) and wins (field 3). Only ERA has a games qualifier,
    ''' checked against Data(11).
    ''' </summary>
    Public Sub Show_PitchStat_D()
        'SET CAT GRID
        Dim iHR() As Integer, iG As Integer, iB1 As Integer, iStr As String, iWCPS As Integer
        Dim iS1 As Integer, iSC As Integer, iS2 As Integer, iG2 As Integer, iB3 As Integer, iS3 As String
        Dim iWP As Integer

        glRep = New c_Rep
        glRep.Weekly = True

        ' The same first-day-through-today range as the batting leaders.
        glWeek.Dates(0, 0) = 1
        glWeek.Dates(1, 0) = 1

        With glMiscDB.dScheduleCurrent
            'assume date = last game played
            glWeek.Dates(0, 1) = .Month
            glWeek.Dates(1, 1) = .Day
        End With

        For iG = 1 To (glConfDB.Count - 1)

            'show caption  - pitching leaders
            If glConfDB.Count = 2 Then
                glSeasonW.stk_replaydaily5.Children.Add(AddConfHeader("Pitching Leaders", iG))
            ElseIf iG = 1 Then
                glSeasonW.stk_replaydaily2.Children.Add(AddConfHeader("Pitching Leaders", iG))
            Else
                glSeasonW.stk_replaydaily4.Children.Add(AddConfHeader("Pitching Leaders", iG))
            End If

            glRep.TeamF = iG
            ' Pitching stats are gathered once per conference and reused for all three categories.
            GetPitchStats()

            For iB3 = 1 To 3

                iStr = ""
                Select Case iB3
                    Case 1
                        'era
                        iStr = "Earned Run Average"
                        glRep.Sort = 22
                        ' iS1 = -1 flips the comparison so that the one "greater than" test finds
                        ' the lowest ERA; for example, -2.50 beats -3.10. Strikeouts and wins use
                        ' 1.
                        iS1 = -1
                    Case 2
                        'k
                        iStr = "Strikeouts"
                        glRep.Sort = 18
                        iS1 = 1
                    Case 3
                        'w
                        iStr = "Wins"
                        glRep.Sort = 3
                        iS1 = 1
                End Select
                If glConfDB.Count = 2 Then
                    AddRDTB(glSeasonW.stk_replaydaily5, iStr)
                ElseIf iG = 1 Then
                    AddRDTB(glSeasonW.stk_replaydaily2, iStr)
                Else
                    AddRDTB(glSeasonW.stk_replaydaily4, iStr)
                End If

                ReDim iHR(2)
                'find top pitchers for the sort
                For iB1 = 1 To (glSplitStats.Count - 1)
                    If iB3 = 1 Then
                        'difference between era and others - set that cat up here
                        iSC = 0
                        iWP = 0
                        For iS2 = 36 To 40
                            If glSplitStats(iB1).Data(iS2) > 0 Then
                                iSC = (iSC + 1)
                                iWP += glTempStandings(glSplitStats(iB1).Data(iS2), 3).W
                                iWP += glTempStandings(glSplitStats(iB1).Data(iS2), 3).L
                                iWP += glTempStandings(glSplitStats(iB1).Data(iS2), 3).T
                            End If
                        Next
                        ' The ERA qualifier is three times the average total games of the
                        ' pitcher's teams. For example, one team with 70 games requires 210 in
                        ' Data(11).
                        iWCPS = (iWP * 3 / iSC)
                    ElseIf iB3 = 2 Or iB3 = 3 Then
                        iWCPS = 0
                    End If
                    If glSplitStats(iB1).Data(11) >= iWCPS Then
                        'find highest 2
                        For iB2 = 2 To 1 Step -1
                            'sort descending* type
                            If glSplitStats(iB1).Data(glRep.Sort) * iS1 > glSplitStats(iHR(iB2)).Data(glRep.Sort) * iS1 Or iHR(iB2) = 0 Then
                                If iB2 = 2 Then
                                    iHR(2) = iB1
                                Else
                                    iHR(iB2 + 1) = iHR(iB2)
                                    iHR(iB2) = iB1
                                End If
                            End If
                        Next
                    End If
                Next
                'find # of pitchers to list
                iG2 = 0
                For iB2 = 1 To 2
                    If iHR(iB2) > 0 Then
                        iG2 = (iG2 + 1)
                    End If
                Next
                Dim d2 As New Grid
                d2.Background = New Windows.Media.SolidColorBrush(mConfCol(iG))
                d2.Margin = New Windows.Thickness(0, 0, 0, fGetMargin(8))
                d2.Background.Opacity = 0.1
                If glConfDB.Count = 2 Then
                    glSeasonW.stk_replaydaily5.Children.Add(d2)
                ElseIf iG = 1 Then
                    glSeasonW.stk_replaydaily2.Children.Add(d2)
                Else
                    glSeasonW.stk_replaydaily4.Children.Add(d2)
                End If
                d2.ColumnDefinitions.Add(New ColumnDefinition)
                d2.ColumnDefinitions.Add(New ColumnDefinition)
                d2.ColumnDefinitions(0).Width = New GridLength(4, GridUnitType.Star)
                'name
                For iB2 = 1 To iG2
                    d2.RowDefinitions.Add(New RowDefinition)

                    iStr = fGetFullName(glSplitStats(iHR(iB2)).Data(1))
                    iS3 = ""
                    For iS2 = 36 To 40
                        If glSplitStats(iHR(iB2)).Data(iS2) > 0 Then
                            If iS3 = "" Then
                                iS3 = fGetSNameT(glSplitStats(iHR(iB2)).Data(iS2), False)
                            Else
                                iS3 = iS3 & "/" & fGetSNameT(glSplitStats(iHR(iB2)).Data(iS2), False)
                            End If
                        End If
                    Next

                    iStr = iStr & " " & iS3
                    AddGridTB(d2, iStr, glData.LinkBrush, d2.RowDefinitions.Count - 1, 0, "LZ", 10, 1, 1, "1:" & Right("0000" & Format(glSplitStats(iHR(iB2)).Data(1), ""), 4), "")

                    If glRep.Sort = 22 Then
                        'decimal
                        AddGridTB(d2, Format(glSplitStats(iHR(iB2)).Data(glRep.Sort), "#0.00"), Windows.Media.Brushes.Black, d2.RowDefinitions.Count - 1, 1, "R", 10, 1, 1, "", "")
                    Else
                        AddGridTB(d2, Format(glSplitStats(iHR(iB2)).Data(glRep.Sort), ""), Windows.Media.Brushes.Black, d2.RowDefinitions.Count - 1, 1, "R", 10, 1, 1, "", "")
                    End If
                Next

            Next
        Next

        ' Weekly mode is switched off once every leader grid has been built.
        glRep.Weekly = False

    End Sub

End Module
