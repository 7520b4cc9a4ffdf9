' Builds a one-team summary page in the season window from WPF grids stacked in five panels. The
' page holds a header bar with the record and a team picker, standings or playoff series, team
' rankings, unavailable players, recent and upcoming games, batting and pitching leaders, a
' derived lineup, the rotation, the bullpen and highlights. ShowTeamSummaryNew clears the panels
' and calls every section builder in a fixed order; the team picker re-enters it, and clickable
' labels carry tags that handlers such as TeamLink and TeamScheduleClick read. Module state ties
' sections together: mStarters passes from rotation to bullpen, and the mHigh arrays pass from
' SetHighLights_T to the highlight display and headlines.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_replay_teamSummary

    ''' <summary>
    ''' Holds this team's qualifying highlights at indexes 1 to mNoHigh, with index 0 left empty.
    ''' SetHighLights_T overwrites each entry's DayNumber with its display rank. mHighSort is a
    ''' permutation of those indexes in rank order, so readers always go through mHigh(mHighSort(x))
    ''' rather than mHigh(x).
    ''' </summary>
    Private mHigh() As c_HighlightsDB                          'Highlights
    Private mNoHigh As Integer
    Private mHighSort() As Integer

    ''' <summary>
    ''' One brush made from the team's second colour is assigned as the background of every section
    ''' grid. Because all grids share this one object, the Opacity of 0.1 that each section sets is
    ''' applied to the same brush each time.
    ''' </summary>
    Dim mGridColor As Brush
    ''' <summary>
    ''' Raised while the team combo box is filled and its selection is set, so TrackTeam_Changed
    ''' ignores the SelectionChanged events that this setup fires itself.
    ''' </summary>
    Dim mNoNo As Boolean
    ''' <summary>
    ''' True when the team has neither wins nor losses in glStandingsDB. It hides the record text in
    ''' the header and every results-based section, which leaves the standings, rotation, bullpen
    ''' and games.
    ''' </summary>
    Dim mBlock As Boolean
    ''' <summary>
    ''' Holds the UIDs of the pitchers shown in the starting rotation, from index 1.
    ''' ShowStartingRotation writes it and ShowTeamBullpen reads it to leave those pitchers out, so
    ''' the rotation must be built before the bullpen on every refresh.
    ''' </summary>
    Private mStarters() As Integer

    ''' <summary>
    ''' Rebuilds the whole page for glData.Team. Each section appends its header and grid to a
    ''' panel, so the call order below is also the top-to-bottom order inside each panel. Panel 1
    ''' gets standings or series, rankings and unavailable players. Panel 2 gets games, panel 3
    ''' batting leaders and the lineup, panel 4 pitching leaders, rotation and bullpen, and panel 5
    ''' the game of the season and highlights.
    ''' </summary>
    Sub ShowTeamSummaryNew()
        'New summary display

        Mouse.OverrideCursor = Cursors.Wait

        'Default to team 1 if nothing set
        If glData.Team = 0 Or glData.Team > glTeamsDB.Count - 1 Then glData.Team = 1

        ' The brush is made again on every refresh, so section backgrounds follow the team just
        ' selected in the picker.
        mGridColor = New SolidColorBrush(GetTeamColor(glData.Team, 2))

        ' A team at 0-0 makes this True. One decided game in either column makes it False.
        mBlock = (glStandingsDB(glData.Team).W + glStandingsDB(glData.Team).l = 0)

        ' ReDim without Preserve discards whatever glWeek.Dates held and leaves a fresh 51 by 5
        ' array.
        ReDim glWeek.Dates(50, 4)

        With glSeasonW
            ' The viewer gets the window height minus six thirtieths of it, and the grid's minimum
            ' gets the height minus 6.5 thirtieths. For an ActualHeight of 900 that is 900 - 180 =
            ' 720 and 900 - 195 = 705.
            .sv_TeamTrack.Height = glSeasonW.ActualHeight - (glSeasonW.ActualHeight / 30) * 6
            .g_TeamTrack.MinHeight = glSeasonW.ActualHeight - (glSeasonW.ActualHeight / 30) * 6.5
            .sv_TeamTrack.Visibility = Visibility.Visible
            .sv_schedule.Visibility = Visibility.Collapsed
            .sv_replaydaily.Visibility = Visibility.Collapsed
            .sv_RTS.Visibility = Visibility.Collapsed
            .g_TeamTrack.Background = Brushes.White

            ' Clearing all five panels first lets a team change rebuild the page without the new
            ' sections piling up under the old ones.
            .stk_TeamTrack1.Children.Clear()
            .stk_TeamTrack2.Children.Clear()
            .stk_TeamTrack3.Children.Clear()
            .stk_TeamTrack4.Children.Clear()
            .stk_TeamTrack5.Children.Clear()

            .stk_TeamTrack1.Margin = New Thickness(fGetMargin(4))
            .stk_TeamTrack2.Margin = New Thickness(fGetMargin(4))
            .stk_TeamTrack3.Margin = New Thickness(fGetMargin(4))
            .stk_TeamTrack4.Margin = New Thickness(fGetMargin(4))
            .stk_TeamTrack5.Margin = New Thickness(fGetMargin(4))
        End With

        ' The header uses mBlock, set above, to decide whether to write the record line, so it
        ' must run after that assignment.
        DisplayTeamTrackHeader()

        'First standings 
        If glSeasonOptions.Exhibition = True Or glMiscDB.Playoff Then
            ' Exhibitions and playoffs show series built from the schedule instead of the division
            ' table. Team rankings are skipped in the same case below.
            ShowPlayoff_T()
        Else
            ShowStandings_T()
        End If

        ' Every section in this block reads season results, so it is left out for a team with no
        ' decided games.
        If Not mBlock Then
            Show_PlayerBStats_T()
            Show_PlayerPStats_T()

            If Not (glSeasonOptions.Exhibition = True Or glMiscDB.Playoff) Then Show_TeamStats_T()
            Show_GOT()
            ' SetHighLights_T resets and refills mHigh, mHighSort and mNoHigh. It must run before
            ' the mNoHigh test and before Show_HighLightsT, or those would see the previous team's
            ' highlights.
            SetHighLights_T()
            ShowBattingLineup()

            If mNoHigh > 0 Then Show_HighLightsT()

            Show_Transactions_T()
        End If

        ' The rotation must come before the bullpen because it fills mStarters. Both run even when
        ' mBlock is set, since they can work from profile slots alone.
        ShowStartingRotation()
        ShowTeamBullpen()

        ShowGames_T()

        Mouse.OverrideCursor = Nothing
        ' Returns the viewer to the top after the rebuild, for instance after another team is
        ' picked while the page is scrolled down.
        glSeasonW.sv_TeamTrack.ScrollToHome()

    End Sub

    ''' <summary>
    ''' Lists relievers for glData.Team, leaving out rotation members, with a role of closer (1),
    ''' setup (2) or middle relief (3). The first loop chooses the mode. Profile mode ranks by
    ''' profile slot numbers; otherwise pitchers are ranked by a difference of two Stats.Real_T
    ''' values and the list is capped at ten. Rows are sorted by role and then by rank, and show
    ''' stats found through glUIDDB.
    ''' </summary>
    Sub ShowTeamBullpen()
        Dim mPitching As Boolean
        Dim iStats(,) As Integer
        Dim iCount As Integer
        Dim iCount1 As Integer
        Dim iDone As Boolean
        Dim bPlayer() As Boolean
        Dim k As c_PitchersDB
        Dim jj As Integer
        Dim DONE As Boolean
        Dim iMargin As Integer
        Dim mGrid As Grid

        'Pitching Section
        glSeasonW.stk_TeamTrack4.Children.Add(AddTeamHeader("Bullpen"))

        With glTeamsDB(glData.Team).Profile

            mPitching = False

            ' Profile mode turns on only when the team uses profiles and at least one of its
            ' pitchers has a positive MiddleRelief, Setup, Setup8, Setup9 or Setup10 slot. A
            ' Closer slot alone does not turn it on in this loop. The first match ends the scan.
            For jj = 1 To glPitchersDB.Count - 1
                k = glPitchersDB(jj)
                If k.Team = glData.Team Then
                    If glTeamsDB(glData.Team).Profile.UseProfile = True Then
                        If k.Profile.MiddleRelief > 0 Then
                            mPitching = True : Exit For
                        ElseIf k.Profile.Setup > 0 Then
                            mPitching = True : Exit For
                        ElseIf k.Profile.Setup8 > 0 Then
                            mPitching = True : Exit For
                        ElseIf k.Profile.Setup9 > 0 Then
                            mPitching = True : Exit For
                        ElseIf k.Profile.Setup10 > 0 Then
                            mPitching = True : Exit For
                        ElseIf k.Profile.MiddleRelief > 0 Then
                            mPitching = True : Exit For
                        End If
                    End If
                End If
                k = Nothing
            Next jj

            ' Rows of iStats start at 1. Column 0 is the UID, column 1 the sort key (larger sorts
            ' first) and column 2 the role. bPlayer is indexed by UID so that profile mode adds
            ' each pitcher only once.
            ReDim iStats(100, 2)
            iCount = 0
            ReDim bPlayer(glUIDDB.Count - 1)
            For jj = 1 To glPitchersDB.Count - 1
                k = glPitchersDB(jj)
                If k.Team = glData.Team Then

                    ' A single record, matched by index 40, name and year together, is left out of
                    ' this table. The rotation uses the same test.
                    If (jj = 40) And glPitchersDB(jj).sName = "Behrman" And glPitchersDB(jj).Year = 1947 Then
                        'DONT show him here for now!
                    Else
                        DONE = False  'We are only showing the starters if in profile mode, there is a profile and if data for more than 3 innings
                        ' Skips pitchers already placed in the rotation by ShowStartingRotation.
                        ' mStarters index 0 is never compared.
                        For iCount2 As Integer = 1 To UBound(mStarters)
                            If mStarters(iCount2) = k.UID Then
                                DONE = True : Exit For
                            End If
                        Next iCount2


                        If Not DONE Then
                            If mPitching = True Then
                                'First we use the profiles
                                iMargin = 100
                                Dim mExsitingStarter As Boolean = False
                                Dim mExsitingSetup As Boolean = False

                                ' iMargin ends as the smallest positive value among the relief and
                                ' closer slots, with 100 meaning none found. For example, Setup8 =
                                ' 2 and MiddleRelief = 5 give 2. Slot values of 100 or more never
                                ' lower it, so such a pitcher is not listed.
                                If k.Profile.MiddleRelief > 0 And k.Profile.MiddleRelief < iMargin Then iMargin = k.Profile.MiddleRelief
                                If k.Profile.Setup > 0 And k.Profile.Setup < iMargin Then iMargin = k.Profile.Setup
                                If k.Profile.Setup8 > 0 And k.Profile.Setup8 < iMargin Then iMargin = k.Profile.Setup8
                                If k.Profile.Setup9 > 0 And k.Profile.Setup9 < iMargin Then iMargin = k.Profile.Setup9
                                If k.Profile.Setup10 > 0 And k.Profile.Setup10 < iMargin Then iMargin = k.Profile.Setup10
                                If k.Profile.Closer > 0 And k.Profile.Closer < iMargin Then iMargin = k.Profile.Closer

                                ' Role precedence: any positive Closer slot gives role 1 even when
                                ' setup slots are also set. Failing that, any setup slot gives
                                ' role 2, and otherwise the role is 3.
                                If k.Profile.Setup > 0 Or k.Profile.Setup8 > 0 Or k.Profile.Setup9 > 0 Or k.Profile.Setup10 > 0 Then mExsitingSetup = True
                                If k.Profile.Closer > 0 Then mExsitingStarter = True

                                If iMargin <> 100 And Not bPlayer(k.UID) Then
                                    iCount = iCount + 1
                                    bPlayer(k.UID) = True
                                    iStats(iCount, 0) = k.UID
                                    ' Negating the slot lets the descending sort put the lowest
                                    ' slot first. Slots 1, 2 and 4 become keys -1, -2 and -4 and
                                    ' are listed in that order within a role.
                                    iStats(iCount, 1) = 0 - iMargin
                                    If mExsitingStarter Then
                                        iStats(iCount, 2) = 1
                                    ElseIf mExsitingSetup Then
                                        iStats(iCount, 2) = 2
                                    Else
                                        iStats(iCount, 2) = 3
                                    End If
                                End If
                            Else
                                'However if we dont have sufficient profiles, then go to logp and count the up missing opps
                                If k.Stats.Real_T(3) - k.Stats.Real_T(4) > 4 Then   '3 innings should have been played
                                    ' Outside profile mode a pitcher qualifies when Real_T(3)
                                    ' minus Real_T(4) is above 4, and that difference is the key.
                                    ' No duplicate check is made in this branch.
                                    iCount = iCount + 1
                                    iStats(iCount, 0) = k.UID
                                    iStats(iCount, 1) = k.Stats.Real_T(3) - k.Stats.Real_T(4)
                                    ' Without profiles, role 1 comes from the Closer flag and role
                                    ' 2 from a ReliefBonus above 6. Every other qualifying pitcher
                                    ' is role 3.
                                    If k.Closer Then
                                        iStats(iCount, 2) = 1
                                    Else
                                        Select Case k.ReliefBonus
                                            Case Is > 6
                                                iStats(iCount, 2) = 2
                                            Case Else
                                                iStats(iCount, 2) = 3
                                        End Select
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                k = Nothing
            Next jj

            'Finally sort the stats
            iDone = False
            ' Bubble sort over rows 1 to iCount: ascending by role, then descending by key within
            ' a role, swapping all three columns together. Rows (role 2, key -1) and (role 1, key
            ' -3) swap because role 1 leads. Rows (3, 5) and (3, 9) swap so that 9 leads. The loop
            ' repeats until a pass makes no swap.
            Do
                iDone = True
                For jj = 1 To iCount - 1
                    DONE = False
                    If iStats(jj, 2) > iStats(jj + 1, 2) Then DONE = True
                    If iStats(jj, 2) = iStats(jj + 1, 2) Then
                        If iStats(jj, 1) < iStats(jj + 1, 1) Then DONE = True
                    End If
                    If DONE Then
                        iDone = False
                        For ii As Integer = 0 To 2
                            Dim iTemp As Integer = iStats(jj, ii)
                            iStats(jj, ii) = iStats(jj + 1, ii)
                            iStats(jj + 1, ii) = iTemp
                        Next ii
                    End If
                Next jj
            Loop Until iDone = True

            mGrid = New Grid
            glSeasonW.stk_TeamTrack4.Children.Add(mGrid)
            mGrid.Background = mGridColor
            mGrid.Background.Opacity = 0.1

            ' Eleven rows leave row 0 for the headers written next and rows 1 to 10 for pitchers.
            SetGrid(mGrid, 11, 5, 0, "29333")
            AddGridTB(mGrid, "Player", Brushes.Black, 0, 1, "LB", 10)
            AddGridTB(mGrid, "W-L", Brushes.Black, 0, 2, "CB", 10)
            AddGridTB(mGrid, "Hld", Brushes.Black, 0, 3, "CB", 10)
            AddGridTB(mGrid, "ERA", Brushes.Black, 0, 4, "CB", 10)

            iCount1 = iCount
            ' The ten-row cap applies only outside profile mode. In profile mode every listed
            ' reliever is written, at grid row jj.
            If Not mPitching Then If iCount1 > 10 Then iCount1 = 10

            For jj = 1 To iCount1
                Dim mPitcherID As Integer = 0
                ' Each glUIDDB entry has six team-stint slots. The first slot whose TeamPT equals
                ' this team gives, through TeamPS, the index into glPTStatsP. With no match,
                ' mPitcherID stays 0 and only the name and role columns are written.
                For iCount2 As Integer = 0 To 5
                    If glUIDDB(iStats(jj, 0)).TeamPT(iCount2) = glData.Team Then mPitcherID = glUIDDB(iStats(jj, 0)).TeamPS(iCount2) : Exit For
                Next iCount2
                ' The tag is "1:" followed by the UID padded to four digits, so UID 57 gives
                ' "1:0057". Every player name in this module uses the same tag form.
                AddGridTB(mGrid, fGetFullName(iStats(jj, 0)), New SolidColorBrush(Color.FromRgb(32, 91, 176)), jj, 1, "LZ", 10, , , "1:" & Right("0000" & Format(iStats(jj, 0), ""), 4))

                If mPitcherID > 0 Then
                    ' Closers show Data(10) followed by " SV" in the W-L column. Everybody else
                    ' shows Data(3) and Data(4) joined by a dash.
                    If iStats(jj, 2) = 1 Then
                        AddGridTB(mGrid, glPTStatsP(mPitcherID).Data(10, 0, 0) & " SV", Brushes.Black, jj, 2, "C", 10)
                    Else
                        AddGridTB(mGrid, glPTStatsP(mPitcherID).Data(3, 0, 0) & "-" & glPTStatsP(mPitcherID).Data(4, 0, 0), Brushes.Black, jj, 2, "C", 10)
                    End If
                    AddGridTB(mGrid, glPTStatsP(mPitcherID).Data(34, 0, 0), Brushes.Black, jj, 3, "C", 10)
                    AddGridTB(mGrid, Format(glPTStatsP(mPitcherID).Data(22, 0, 0), "0.00"), Brushes.Black, jj, 4, "C", 10)
                End If
                ' Converts the role to a two-letter label at offset 1 + (role - 1) * 2 in
                ' "CLSUMR": 1 gives "CL", 2 gives "SU" and 3 gives "MR".
                AddGridTB(mGrid, Mid("CLSUMR", 1 + (iStats(jj, 2) - 1) * 2, 2), Brushes.Black, jj, 0, "C", 10)
            Next jj
        End With

        ' The footer link carries the tag "team:9", which TeamLink splits when it is clicked.
        glSeasonW.stk_TeamTrack4.Children.Add(AddTeamLink("TEAM PROFILES", 9))

    End Sub

    ''' <summary>
    ''' Lists starters for glData.Team, ranked by StarterP slot in profile mode or by Real_T(4)
    ''' otherwise, and stores the UIDs shown in mStarters. For each one it shows a team record
    ''' worked out from his game logs, then his W-L and ERA from glPTStatsP.
    ''' </summary>
    Sub ShowStartingRotation()
        'Next the starters
        'First section is pitching
        Dim mPitching As Boolean
        Dim iStats(,) As Integer
        Dim iCount As Integer
        Dim iCount1 As Integer
        Dim iDone As Boolean
        Dim k As c_PitchersDB
        Dim jj, ii As Integer
        Dim mGrid As Grid

        glSeasonW.stk_TeamTrack4.Children.Add(AddTeamHeader("Starting Rotation"))


        mPitching = False
        ' Profile mode here needs a team pitcher with a positive StarterP, plus either team
        ' profiles switched on or that pitcher's own bRaft flag. The scan does not stop at the
        ' first match, which gives the same result.
        For jj = 1 To glPitchersDB.Count - 1
            k = glPitchersDB(jj)
            If k.Team = glData.Team Then
                If (glTeamsDB(glData.Team).Profile.UseProfile = True) Or k.bRaft Then
                    If k.Profile.StarterP > 0 Then mPitching = True
                End If
            End If
            k = Nothing
        Next jj

        ReDim iStats(100, 1)
        iCount = 0
        For jj = 1 To glPitchersDB.Count - 1
            k = glPitchersDB(jj)
            If k.Team = glData.Team Then
                If (jj = 40) And glPitchersDB(jj).sName = "Behrman" And glPitchersDB(jj).Year = 1947 Then
                    'DONT show him here for now!
                Else
                    ' Once profile mode is on, every team pitcher with a positive StarterP
                    ' qualifies, whatever enabled the mode, keyed by -StarterP so slot 1 leads.
                    ' Otherwise any pitcher with a positive Real_T(4) qualifies, keyed by that
                    ' value.
                    If mPitching Then
                        'First we use the profiles
                        If k.Profile.StarterP > 0 Then
                            iCount = iCount + 1
                            iStats(iCount, 0) = k.UID
                            iStats(iCount, 1) = 0 - k.Profile.StarterP
                        End If
                    Else
                        'However if we dont have sufficient profiles, then go to logp and count the up missing opps
                        If k.Stats.Real_T(4) > 0 Then
                            iCount = iCount + 1
                            iStats(iCount, 0) = k.UID
                            iStats(iCount, 1) = k.Stats.Real_T(4)
                        End If
                    End If
                End If
            End If
            k = Nothing
        Next jj

        iDone = False
        ' Descending bubble sort on the key alone. Only a smaller key sitting above a larger one
        ' is swapped, so equal keys keep their scan order.
        Do
            iDone = True
            For jj = 1 To iCount - 1
                If iStats(jj, 1) < iStats(jj + 1, 1) Then
                    iDone = False
                    For ii = 0 To 1
                        Dim iTemp As Integer = iStats(jj, ii)
                        iStats(jj, ii) = iStats(jj + 1, ii)
                        iStats(jj + 1, ii) = iTemp
                    Next ii
                End If
            Next jj
        Loop Until iDone = True

        mGrid = New Grid
        glSeasonW.stk_TeamTrack4.Children.Add(mGrid)
        mGrid.Background = mGridColor
        mGrid.Background.Opacity = 0.1

        SetGrid(mGrid, 10, 5, 0, "29333")

        AddGridTB(mGrid, "Player", Brushes.Black, 0, 1, "LB", 10)
        AddGridTB(mGrid, "Team", Brushes.Black, 0, 2, "CB", 10)
        AddGridTB(mGrid, "W-L", Brushes.Black, 0, 3, "CB", 10)
        AddGridTB(mGrid, "ERA", Brushes.Black, 0, 4, "CB", 10)
        iCount1 = iCount
        ' The five-row cap applies only outside profile mode. The grid has ten rows, a header plus
        ' nine.
        If Not mPitching Then If iCount1 > 5 Then iCount1 = 5

        ' mStarters is sized to exactly the rows shown. With six candidates outside profile mode,
        ' the sixth is not in mStarters and can still appear in the bullpen if he qualifies there.
        ReDim mStarters(iCount1)
        For jj = 1 To iCount1
            mStarters(jj) = iStats(jj, 0)

            Dim iPitcherID As Integer = 0

            For iCount2 As Integer = 0 To 5
                If glUIDDB(iStats(jj, 0)).TeamPT(iCount2) = glData.Team Then
                    iPitcherID = glUIDDB(iStats(jj, 0)).TeamPS(iCount2)
                    Exit For
                End If
            Next iCount2

            AddGridTB(mGrid, fGetFullName(iStats(jj, 0)), New SolidColorBrush(Color.FromRgb(32, 91, 176)), jj, 1, "LZ", 10, , , "1:" & Right("0000" & Format(iStats(jj, 0), ""), 4))


            '8/16/17 added run t win
            Dim iWin As Integer = 0
            Dim iLoss As Integer = 0

            ' glLogP_Index(uid).Data(0) holds this pitcher's number of log entries, and Data(1)
            ' onward hold their glLogP indexes, where zero means no entry. Only entries whose
            ' Data(6) is 1 are counted. Data(1) of such an entry is the schedule index of the
            ' game.
            For iCount2 As Integer = 1 To CInt(glLogP_Index(iStats(jj, 0)).Data(0))
                If glLogP_Index(iStats(jj, 0)).Data(iCount2) > 0 Then
                    If glLogP(glLogP_Index(iStats(jj, 0)).Data(iCount2)).Data(6) = 1 Then
                        With glScheduleDB(CInt(glLogP(glLogP_Index(iStats(jj, 0)).Data(iCount2)).Data(1)))
                            If .Team(0) = glData.Team Or .Team(1) = glData.Team Then
                                Dim iWhich As Integer = 0
                                ' The side with more runs in Score(0, side) wins, and a tie goes
                                ' to side 0. With Score(0,0) = 4 and Score(0,1) = 6, side 1 wins.
                                ' The game counts as a win when that side is this team and as a
                                ' loss otherwise.
                                If .Score(0, 1) > .Score(0, 0) Then iWhich = 1
                                If .Team(iWhich) = glData.Team Then
                                    iWin += 1
                                Else
                                    iLoss += 1
                                End If
                            End If
                        End With
                    End If
                End If
            Next iCount2

            ' Column 2, headed "Team", holds this game-log count. Column 3 holds the pitcher's own
            ' Data(3) and Data(4) from glPTStatsP.
            AddGridTB(mGrid, iWin & "-" & iLoss, Brushes.Black, jj, 2, "C", 10)

            AddGridTB(mGrid, glPTStatsP(iPitcherID).Data(3, 0, 0) & "-" & glPTStatsP(iPitcherID).Data(4, 0, 0), Brushes.Black, jj, 3, "C", 10)
            AddGridTB(mGrid, Format(glPTStatsP(iPitcherID).Data(22, 0, 0), "0.00"), Brushes.Black, jj, 4, "C", 10)
            AddGridTB(mGrid, "SP", Brushes.Black, jj, 0, "C", 10)
        Next jj

    End Sub

    ''' <summary>
    ''' Derives a lineup: each row gets a fielding position and a player, then rows are ordered by
    ''' each player's most frequent batting slot. In iLineup rows 1 to 9, column 3 is the position
    ''' code (starting at the row number), column 1 the UID, column 2 the count that won the row,
    ''' and column 0 the batting order.
    ''' </summary>
    Sub ShowBattingLineup()
        Dim iLineup(,) As Integer

        Dim iBatting(,) As Integer
        Dim mDH As Boolean
        Dim iCount As Integer
        Dim iLeadOff() As Integer

        'We simply move the highest totals to the 1-4 lineup slots, but leave the team as a whole
        'if the first OF is great, then leave CF based on CF position only....
        Dim bPlayer() As Boolean
        Dim k As Integer
        Dim DONE As Boolean = False
        Dim jj As Integer
        Dim mStat1 As c_Stats1_COL
        Dim ll As Integer
        Dim mGrid As Grid


        'Create the default lineup first based on positon games played
        ReDim iLineup(9, 3)
        For ii As Integer = 1 To 9
            iLineup(ii, 3) = ii
        Next ii

        ' iBatting is indexed by UID. Columns 1 to 9 total a fielding value per position, column
        ' 10 holds the best total, column 0 the position that gave it, and column 11 flags a
        ' player with fielding rows for this team.
        ReDim iBatting(glUIDDB.Count - 1, 11)  'Will be a running total of the hole teams stats for the first 4 lineup spots

        '---------------------------------------------------------------------------------------------------------

        mDH = False
        ' When the option DH is 1, the team's own DH flag decides. Any other option value uses the
        ' DH setting of the team's conference.
        Select Case glSeasonOptions.DH
            Case 1
                If glTeamsDB(glData.Team).DH = 1 Then mDH = True
            Case Else
                If glConfDB(glTeamsDB(glData.Team).Conf).DH > 0 Then mDH = True
        End Select

        'Finally we use games started if we have a dh
        If mDH Then
            ' With a DH, row 1 becomes position code 10. It goes to the team batter with the most
            ' log entries whose Data(30) is 10, compared strictly, so the first batter to reach
            ' the best count keeps the row. Without a DH, row 1 keeps position 1 and is hidden
            ' when the lineup is displayed.
            iLineup(1, 3) = 10
            For jj = 1 To glPTStatsB.Count - 1
                k = glPTStatsB(jj).Data(1, 0, 0)
                iCount = 0
                If glPTStatsB(jj).Data(2, 0, 0) = glData.Team Then
                    For iCount1 As Integer = 1 To CInt(glLogB_Index(k).Data(0))
                        If glLogB_Index(k).Data(iCount1) > 0 Then
                            mStat1 = glLogB(CInt(glLogB_Index(k).Data(iCount1)))
                            If mStat1.Data(30) = 10 Then
                                iCount = iCount + 1
                            End If
                            mStat1 = Nothing
                        End If
                    Next iCount1
                End If
                If iCount > iLineup(1, 2) Then
                    iLineup(1, 2) = iCount
                    iLineup(1, 1) = k
                End If
            Next jj
        End If
        '---------------------------------------------------------------------------------------------------------



        '----------------------------------------------------------------------------------------------------------
        ReDim bPlayer(glUIDDB.Count - 1)
        ' Marks players who already hold a row, which at this point can only be the DH; empty rows
        ' mark index 0. A marked DH then takes no part in the fielding totals below.
        For ii As Integer = 1 To 9
            bPlayer(iLineup(ii, 1)) = True
        Next
        'Now just make sure we aren't missing anything, key here is to find any extra players missing.....
        For ii As Integer = 1 To glPTStatsF.Count - 1
            ' Each fielding row of this team adds its Data(10,0) value to the player's column for
            ' the position given by Data(3,0).
            If glPTStatsF(ii).Data(2, 0) = glData.Team And Not bPlayer(glPTStatsF(ii).Data(1, 0)) Then
                k = glPTStatsF(ii).Data(3, 0)
                iBatting(glPTStatsF(ii).Data(1, 0), 11) = 1 'played here
                iBatting(glPTStatsF(ii).Data(1, 0), k) += glPTStatsF(ii).Data(10, 0) 'plate appearances
            End If
        Next ii

        'Now find who played the most in
        For ii As Integer = 1 To glUIDDB.Count - 1
            If iBatting(ii, 11) = 1 Then
                For iCount2 As Integer = 1 To 9
                    If iBatting(ii, iCount2) > iBatting(ii, 10) Then
                        iBatting(ii, 10) = iBatting(ii, iCount2)
                        iBatting(ii, 0) = iCount2
                    End If
                Next iCount2
            End If
        Next ii

        ' A player takes the row of his best position only when his total beats the count already
        ' there. Players are scanned in UID order, so on equal totals the earlier player stays.
        ' Row 1 compares against the DH count set above.
        For ii As Integer = 1 To glUIDDB.Count - 1
            If iBatting(ii, 11) = 1 Then
                If iBatting(ii, 10) > iLineup(iBatting(ii, 0), 2) Then
                    iLineup(iBatting(ii, 0), 1) = ii
                    iLineup(iBatting(ii, 0), 2) = iBatting(ii, 10)
                End If
            End If
        Next ii

        '====================================================================================================================

        For ll = 1 To 9
            'if we have someone playing here.....
            If iLineup(ll, 1) > 0 Then

                'Next we get the base ability based on LeadOff
                'This is the fall back spots
                ReDim iLeadOff(9)
                ' Counts each placed player's log entries by their Data(29) value, from 0 to 9.
                ' The value from 1 to 9 with the most entries, ties going to the lower one,
                ' becomes his batting order in column 0. With no such entries it stays 0.
                For x = 1 To CInt(glLogB_Index(iLineup(ll, 1)).Data(0))
                    If glLogB_Index(iLineup(ll, 1)).Data(x) > 0 Then
                        mStat1 = glLogB(glLogB_Index(iLineup(ll, 1)).Data(x))
                        iLeadOff(CInt(mStat1.Data(29))) += 1
                        mStat1 = Nothing
                    End If
                Next x

                'get totals -> Use lineup count if
                k = 0
                For iCount2 As Integer = 1 To 9
                    If iLeadOff(iCount2) > k Then
                        k = iLeadOff(iCount2)
                        iLineup(ll, 0) = iCount2
                    End If
                Next iCount2
            End If
        Next ll
        '-----------------------------------------

        'Put them in order
        DONE = False
        ' Sorts the rows ascending by batting order, moving all four columns. Row numbers then
        ' follow the batting order, and rows with order 0 come first.
        Do
            DONE = True
            For ii As Integer = 1 To 9 - 1
                If iLineup(ii, 0) > iLineup(ii + 1, 0) Then
                    DONE = False
                    For ll = 0 To 3
                        Dim iTemp As Integer = iLineup(ii, ll)
                        iLineup(ii, ll) = iLineup(ii + 1, ll)
                        iLineup(ii + 1, ll) = iTemp
                    Next ll
                End If
            Next ii
        Loop Until DONE = True

        glSeasonW.stk_TeamTrack3.Children.Add(AddTeamHeader("Lineup"))
        mGrid = New Grid
        glSeasonW.stk_TeamTrack3.Children.Add(mGrid)
        mGrid.Background = mGridColor
        mGrid.Background.Opacity = 0.1

        SetGrid(mGrid, 10, 4, 0, "1311")
        AddGridTB(mGrid, "Pos", Brushes.Black, 0, 0, "CB", 10)
        AddGridTB(mGrid, "Player", Brushes.Black, 0, 1, "LB", 10)
        AddGridTB(mGrid, "Avg", Brushes.Black, 0, 2, "CB", 10)
        AddGridTB(mGrid, "HR", Brushes.Black, 0, 3, "CB", 10)

        For ii = 1 To 9
            ' A row is shown only when it has a player and a position code above 1, so a pitcher
            ' row never appears. The grid row is the sorted row number, so skipped rows leave
            ' gaps.
            If iLineup(ii, 1) > 0 And iLineup(ii, 3) > 1 Then
                Dim iStatID As Integer = 0
                For iCount1 As Integer = 0 To 5
                    If glUIDDB(iLineup(ii, 1)).TeamBT(iCount1) = glData.Team Then
                        ' Finds the batter's stat entry for this team through the six TeamBT and
                        ' TeamBS slots, as the bullpen does for pitchers. With no match, iStatID
                        ' stays 0.
                        iStatID = glUIDDB(iLineup(ii, 1)).TeamBS(iCount1)
                        Exit For
                    End If
                Next iCount1
                AddGridTB(mGrid, fGetFullName(iLineup(ii, 1)), New SolidColorBrush(Color.FromRgb(32, 91, 176)), ii, 1, "LZ", 10, , , "1:" & Right("0000" & Format(iLineup(ii, 1), ""), 4))
                ' The two numbers written here under the "Avg" and "HR" headers are Data(15),
                ' formatted with three decimals and no leading zero, and Data(9).
                AddGridTB(mGrid, Format(glPTStatsB(iStatID).Data(15, 0, 0), "#.000"), Brushes.Black, ii, 2, "C", 10)
                AddGridTB(mGrid, Format(glPTStatsB(iStatID).Data(9, 0, 0), ""), Brushes.Black, ii, 3, "C", 10)
                ' Converts the position code at offset 1 + (code - 1) * 2 in a 20-character
                ' string, then trims it: 2 gives "C", 3 gives "1B" and 10 gives "DH". The label is
                ' written only for rows that have a batting order.
                If iLineup(ii, 0) > 0 Then AddGridTB(mGrid, Trim(Mid("P C 1B2B3BSSLFCFRFDH", 1 + (iLineup(ii, 3) - 1) * 2, 2)), Brushes.Black, ii, 0, "C", 10)

            End If

        Next ii

        glSeasonW.stk_TeamTrack3.Children.Add(AddTeamLink("LINEUP SELECTION", 8))

    End Sub

    ''' <summary>
    ''' Builds two blocks: offence rows 1 to 5 use stat type 1 and pitching rows 6 to 9 use type 2,
    ''' each passing a stat index to FindTeamStatPos. Column 2 shows the result for the team's
    ''' conference and column 0 the second value returned. Column 3, headed "TOT", is filled by a
    ''' second call with 0 as the last argument, only when more than one conference exists. The grid
    ''' joins panel 1 only after it is filled.
    ''' </summary>
    Sub Show_TeamStats_T()

        'Rank teams based on runs for and runs aginst
        Dim mGrid As Grid
        Dim mStat As String

        glSeasonW.stk_TeamTrack1.Children.Add(AddTeamHeader("Team Rankings"))

        mGrid = New Grid

        mGrid.Background = mGridColor
        mGrid.Background.Opacity = 0.1
        SetGrid(mGrid, 12, 4, 0, "1311")
        AddGridTB(mGrid, "Statistic", Brushes.Black, 0, 1, "LB", 10)
        AddGridTB(mGrid, glConfDB(glTeamsDB(glData.Team).Conf).sName, Brushes.Black, 0, 2, "CB", 10)
        If glConfDB.Count - 1 > 1 Then AddGridTB(mGrid, "TOT", Brushes.Black, 0, 3, "CB", 10)

        For x = 0 To 4
            Dim iStat As Integer = 0
            Select Case x
                Case 0
                    mStat = "Runs Scored" : iStat = 5
                Case 1
                    mStat = "Batting Average" : iStat = 15
                Case 2
                    mStat = "On Base Pct" : iStat = 16
                Case 3
                    mStat = "Home Runs" : iStat = 9
                Case 4
                    mStat = "Stolen Bases" : iStat = 11
            End Select

            AddGridTB(mGrid, mStat, Brushes.Black, x + 1, 1, "L", 10)
            Dim sDiv As String = ""
            Dim sTot As String = 0
            ' sDiv and sTot are passed in and displayed right after the call, so FindTeamStatPos
            ' is what fills them. sDiv is cleared before the second call, and the sTot from that
            ' call is not displayed.
            FindTeamStatPos(glData.Team, iStat, 1, sDiv, sTot, glTeamsDB(glData.Team).Conf)
            AddGridTB(mGrid, sDiv, Brushes.Black, x + 1, 2, "C", 10)
            AddGridTB(mGrid, sTot, Brushes.Black, x + 1, 0, "CB", 10)

            If glConfDB.Count - 1 > 1 Then
                sDiv = ""
                FindTeamStatPos(glData.Team, iStat, 1, sDiv, sTot, 0)
                AddGridTB(mGrid, sDiv, Brushes.Black, x + 1, 3, "C", 10)
            End If

        Next x

        For x = 0 To 3
            Dim iStat As Integer = 0
            Select Case x
                Case 0
                    mStat = "Runs Against" : iStat = 13
                Case 1
                    mStat = "Earned Run Average" : iStat = 22
                Case 2
                    mStat = "WHIP" : iStat = 23
                Case 3
                    mStat = "Batting Avg Against" : iStat = 35
            End Select

            AddGridTB(mGrid, mStat, Brushes.Black, x + 6, 1, "L", 10)
            Dim sDiv As String = ""
            Dim sTot As String = 0
            FindTeamStatPos(glData.Team, iStat, 2, sDiv, sTot, glTeamsDB(glData.Team).Conf)
            AddGridTB(mGrid, sDiv, Brushes.Black, x + 6, 2, "C", 10)
            AddGridTB(mGrid, sTot, Brushes.Black, x + 6, 0, "CB", 10)

            If glConfDB.Count - 1 > 1 Then
                sDiv = ""
                FindTeamStatPos(glData.Team, iStat, 2, sDiv, sTot, 0)
                AddGridTB(mGrid, sDiv, Brushes.Black, x + 6, 3, "C", 10)
            End If

        Next x

        glSeasonW.stk_TeamTrack1.Children.Add(mGrid)

    End Sub

    ''' <summary>
    ''' Each of the four batting categories takes four rows of a 16-row grid: the label at row 4 *
    ''' ll and the top three in the rows after it. Rows are a quarter of ActualHeight/12 high, so
    ''' the leader's picture, capped at ActualHeight/12, spans those four rows. At a height of 960,
    ''' rows are 20 and the picture is at most 80.
    ''' </summary>
    Sub Show_PlayerBStats_T()

        Dim iLeader1() As Integer
        Dim fLeader1() As String
        Dim mStat As String
        Dim mGrid As Grid
        Dim ll As Integer

        glSeasonW.stk_TeamTrack3.Children.Add(AddTeamHeader("Batting Leaders"))

        mGrid = New Grid
        mGrid.Background = mGridColor
        mGrid.Background.Opacity = 0.1
        SetGrid(mGrid, 16, 3, (glSeasonW.ActualHeight / 12) / 4, "251")

        mStat = ""

        For ll = 0 To 3
            Dim mStatIndex As Integer = 0
            Select Case ll
                Case 0 : mStat = "Batting AVG" : mStatIndex = 15
                Case 1 : mStat = "Home Runs" : mStatIndex = 9
                Case 2 : mStat = "Runs Batted In" : mStatIndex = 10
                Case 3 : mStat = "Stolen Bases" : mStatIndex = 11
            End Select

            ' The arrays are made again for each category because GetTop3 writes only the slots it
            ' fills. Without this, a category with fewer than three qualifiers would show players
            ' left over from the category before.
            ReDim iLeader1(3), fLeader1(3)
            Dim iRow As Integer = (4 * ll)
            AddGridTB(mGrid, mStat, Brushes.Black, iRow, 1, "LB", 10)

            GetTop3(mStatIndex, 1, iLeader1, fLeader1)
            For jj As Integer = 1 To 3
                ' Slots with ID 0 are skipped, so a category with fewer qualifiers leaves blank
                ' rows. Only the first leader gets a picture, and only when fGetPPic returns a
                ' file name.
                If iLeader1(jj) > 0 Then
                    If jj = 1 Then
                        Dim sPicFile As String = fGetPPic(iLeader1(jj), glData.Team)
                        If sPicFile <> "" Then AddGridImage(sPicFile, mGrid, iRow, 0, 4, 1, False, (glSeasonW.ActualHeight / 12))
                    End If
                    AddGridTB(mGrid, fGetFullName(iLeader1(jj)), New SolidColorBrush(Color.FromRgb(32, 91, 176)), iRow + jj, 1, "LZ", 10, , , "1:" & Right("0000" & Format(iLeader1(jj), ""), 4))
                    AddGridTB(mGrid, fLeader1(jj) & " ", Brushes.Black, iRow + jj, 2, "RB", 10)
                End If
            Next

        Next ll
        glSeasonW.stk_TeamTrack3.Children.Add(mGrid)
        glSeasonW.stk_TeamTrack3.Children.Add(AddTeamLink("FULL BATTING STATS", 3))
    End Sub

    ''' <summary>
    ''' Uses the same layout as Show_PlayerBStats_T, but reads pitching stats (type 2), writes to
    ''' panel 4 and trims names.
    ''' </summary>
    Sub Show_PlayerPStats_T()
        Dim iLeader1() As Integer
        Dim fLeader1() As String
        Dim mStat As String
        Dim mGrid As Grid
        Dim ll As Integer

        glSeasonW.stk_TeamTrack4.Children.Add(AddTeamHeader("Pitching Leaders"))
        mGrid = New Grid
        mGrid.Background = mGridColor
        mGrid.Background.Opacity = 0.1
        SetGrid(mGrid, 16, 3, (glSeasonW.ActualHeight / 12) / 4, "251")

        mStat = ""

        For ll = 0 To 3
            Dim mStatIndex As Integer = 0
            Select Case ll
                Case 0 : mStat = "Earned Run Average" : mStatIndex = 22
                Case 1 : mStat = "Wins" : mStatIndex = 3
                Case 2 : mStat = "Strikeouts" : mStatIndex = 18
                Case 3 : mStat = "Innings Pitched" : mStatIndex = 11
            End Select

            ReDim iLeader1(3), fLeader1(3)
            Dim iRow As Integer = (4 * ll)
            AddGridTB(mGrid, mStat, Brushes.Black, iRow, 1, "LB", 10)

            GetTop3(mStatIndex, 2, iLeader1, fLeader1)
            For jj As Integer = 1 To 3
                If iLeader1(jj) > 0 Then
                    If jj = 1 Then
                        Dim sPicFile As String = fGetPPic(iLeader1(jj), glData.Team)
                        If sPicFile <> "" Then AddGridImage(sPicFile, mGrid, iRow, 0, 4, 1, False, (glSeasonW.ActualHeight / 12))
                    End If

                    AddGridTB(mGrid, Trim(fGetFullName(iLeader1(jj))), New SolidColorBrush(Color.FromRgb(32, 91, 176)), iRow + jj, 1, "LZ", 10, , , "1:" & Right("0000" & Format(iLeader1(jj), ""), 4))

                    AddGridTB(mGrid, fLeader1(jj) & " ", Brushes.Black, iRow + jj, 2, "RB", 10)
                End If
            Next

        Next ll

        glSeasonW.stk_TeamTrack4.Children.Add(mGrid)
        glSeasonW.stk_TeamTrack4.Children.Add(AddTeamLink("FULL PITCHING STATS", 1))
    End Sub

    ''' <summary>
    ''' Fills ID(1..3) and StatNew(1..3) with the team's top three for stat ThisStat, reading
    ''' glPTStatsB when iWhich is 1 and glPTStatsP when it is 2. Only entries of glData.Team that
    ''' DoesHeQualify accepts are ranked. Index 0 of both arrays is left alone, and unfilled slots
    ''' keep ID 0 for the callers to skip.
    ''' </summary>
    Sub GetTop3(ThisStat As Integer, iWhich As Integer, ByRef ID() As Integer, ByRef StatNew() As String)
        Dim fStat As Single = 0
        Dim fLeader As Single() = New Single(3) {}

        'First step -> if the stat is LOWEST is best -> then we MUST initialise points to 0
        Select Case iWhich
            Case 2  'Pitching
                Select Case ThisStat
                    Case 22, 23, 26 To 32
                        fLeader(1) = 100 : fLeader(2) = 100 : fLeader(3) = 100
                End Select
        End Select

        'OK Lets loop thru stats and find the highest 3 stats
        Select Case iWhich
            Case 1

                For x = 1 To glPTStatsB.Count - 1
                    If glPTStatsB(x).Data(2, 0, 0) = glData.Team Then
                        fStat = glPTStatsB(x).Data(ThisStat, 0, 0)
                        ' DoesHeQualify receives the entry's Data(25) together with the stat, type
                        ' and team. The pitching branch passes Data(11) instead.
                        If DoesHeQualify(glPTStatsB(x).Data(25, 0, 0), ThisStat, iWhich, glData.Team) Then        'If Team Filter Stat We Skip Those Not In Team
                            ' Inserts into a three-slot ranking with strict comparisons, so an
                            ' equal value never displaces an earlier one. Values 5, 8, 8 and 3 in
                            ' scan order give [5,0,0], then [8,5,0], then [8,8,5], and 3 is
                            ' dropped.
                            If fStat > fLeader(1) Then
                                fLeader(3) = fLeader(2)
                                fLeader(2) = fLeader(1)
                                fLeader(1) = fStat
                                ID(3) = ID(2)
                                ID(2) = ID(1)
                                ID(1) = glPTStatsB(x).Data(1, 0, 0)
                            ElseIf fStat > fLeader(2) Then
                                fLeader(3) = fLeader(2)
                                fLeader(2) = fStat
                                ID(3) = ID(2)
                                ID(2) = glPTStatsB(x).Data(1, 0, 0)
                            ElseIf fStat > fLeader(3) Then
                                fLeader(3) = fStat
                                ID(3) = glPTStatsB(x).Data(1, 0, 0)
                            End If
                        End If
                    End If
                Next

                ' Batting indexes 9 to 11 are shown as plain numbers, and 15 and 16 with three
                ' decimals and no leading zero, so 0.3125 gives ".313". Any other batting index
                ' leaves its text empty.
                For x = 1 To 3
                    Select Case ThisStat
                        Case 9 To 11    'display as int
                            StatNew(x) = Format(fLeader(x), "")
                        Case 15, 16
                            StatNew(x) = Format(fLeader(x), "#.000") 'display as avg
                    End Select
                Next x
            Case 2

                For x = 1 To glPTStatsP.Count - 1
                    If glPTStatsP(x).Data(2, 0, 0) = glData.Team Then
                        fStat = glPTStatsP(x).Data(ThisStat, 0, 0)
                        If DoesHeQualify(glPTStatsP(x).Data(11, 0, 0), ThisStat, iWhich, glData.Team) Then        'If Team Filter Stat We Skip Those Not In Team
                            Select Case ThisStat
                                Case 22, 23, 26 To 32
                                    If fStat < fLeader(1) Then
                                        fLeader(3) = fLeader(2)
                                        fLeader(2) = fLeader(1)
                                        fLeader(1) = fStat
                                        ID(3) = ID(2)
                                        ID(2) = ID(1)
                                        ID(1) = glPTStatsP(x).Data(1, 0, 0)
                                    ElseIf fStat < fLeader(2) Then
                                        fLeader(3) = fLeader(2)
                                        fLeader(2) = fStat
                                        ID(3) = ID(2)
                                        ID(2) = glPTStatsP(x).Data(1, 0, 0)
                                    ElseIf fStat < fLeader(3) Then
                                        fLeader(3) = fStat
                                        ID(3) = glPTStatsP(x).Data(1, 0, 0)
                                    End If
                                Case Else
                                    If fStat > fLeader(1) Then
                                        fLeader(3) = fLeader(2)
                                        fLeader(2) = fLeader(1)
                                        fLeader(1) = fStat
                                        ID(3) = ID(2)
                                        ID(2) = ID(1)
                                        ID(1) = glPTStatsP(x).Data(1, 0, 0)
                                    ElseIf fStat > fLeader(2) Then
                                        fLeader(3) = fLeader(2)
                                        fLeader(2) = fStat
                                        ID(3) = ID(2)
                                        ID(2) = glPTStatsP(x).Data(1, 0, 0)
                                    ElseIf fStat > fLeader(3) Then
                                        fLeader(3) = fStat
                                        ID(3) = glPTStatsP(x).Data(1, 0, 0)
                                    End If
                            End Select

                        End If
                    End If
                Next

                For x = 1 To 3
                    Select Case ThisStat
                        ' Innings are held in thirds: 200 gives Int(200 / 3) = 66 with remainder
                        ' 200 - 198 = 2, shown as "66.2".
                        Case 11 'innings pitched
                            Dim iInt As Integer = Int(fLeader(x) / 3)
                            Dim iRem As Integer = fLeader(x) - (iInt * 3)
                            StatNew(x) = iInt & "." & iRem
                        ' Slots that were never filled still get formatted text here (0 or 100),
                        ' but the callers show nothing for them because their ID is 0.
                        Case 22, 23 'avg's
                            StatNew(x) = Format(fLeader(x), "0.00") 'display as avg
                        Case Else
                            StatNew(x) = Format(fLeader(x), "")
                    End Select
                Next x
        End Select

    End Sub

    ''' <summary>
    ''' Lists team batters who cannot play the team's current game but return later in the schedule,
    ''' with the month and day of the return game and their usual position. The list is sorted by
    ''' return date and then by name. With no current game, nothing is added to the panel at all.
    ''' </summary>
    Sub Show_Transactions_T()
        Dim iLogib As Integer
        Dim iTemp As Integer
        'Collectino to hold listing of unavailable players
        Dim iGame As Integer
        Dim jLog_Temp As Collection(Of c_Stats1_COL)
        Dim iPosLast As Integer
        Dim k As Integer
        Dim iSort() As Integer
        Dim mDone As Boolean
        Dim mNoSubs As Integer
        Dim mGrid As Grid
        Dim mGame As Integer
        Dim jj As Integer
        Dim iy As Integer
        Dim mPosLast As Integer
        Dim mJ As Integer

        jLog_Temp = New Collection(Of c_Stats1_COL)
        mGrid = New Grid
        SetGrid(mGrid, 1, 3, 0, "151")

        mGame = 0

        'Get the schedule index of the len of the current selection
        For x = 1 To glScheduleDB.Count - 1
            If glScheduleDB(x).Archived = False Then
                If (glScheduleDB(x).Team(0) = glData.Team Or glScheduleDB(x).Team(1) = glData.Team) Then
                    mGame = x : Exit For
                End If
            End If
        Next x

        If mGame = 0 Then Exit Sub

        'Then find the list of battersdb.inury data for this len
        iPosLast = 0
        ' k is the position of that game in the team's own list Games(1..Games(0)).
        For x = 1 To glTeamGamesDB(glData.Team).Games(0)
            If glTeamGamesDB(glData.Team).Games(x) = mGame Then
                k = x : Exit For
            End If
        Next

        'LogtempTable holds the daya of injured players
        iLogib = 0


        For x = 1 To glBattersDB.Count - 1
            With glBattersDB(x)
                If .Team = glData.Team Then
                    'Does the player eventually return to the lien up?
                    iGame = 0
                    Dim mPlayed As Boolean = False
                    'OK loop thru the days after the len that should be played
                    'If the player is currently injured then loop thru the schedule until he returns, otherwise he is quest for today
                    For iDay As Integer = 1 To k
                        If .Profile.INJ(iDay, 0) = 0 Then
                            mPlayed = True : Exit For
                        End If
                    Next iDay
                    ' Only a player with a non-zero INJ value at game k is looked up further.
                    ' iGame becomes the schedule index of his first later game with a zero value.
                    ' Players with no zero through k, or none after k, are not listed.
                    If .Profile.INJ(k, 0) <> 0 Then
                        For jj = k + 1 To glTeamGamesDB(glData.Team).Games(0)
                            If .Profile.INJ(jj, 0) = 0 Then
                                iGame = glTeamGamesDB(glData.Team).Games(jj) : Exit For
                            End If
                        Next jj
                    End If

                    If iGame > 0 And mPlayed Then  'OK he is injured/out for a period long enough to miss a len and does return
                        ' Each listed player gets a record holding the day of the return game in
                        ' Data(1), the glBattersDB index in Data(2) and the month in Data(5).
                        jLog_Temp.Add(New c_Stats1_COL(7))
                        With jLog_Temp(jLog_Temp.Count - 1)
                            .Data(1) = glScheduleDB(iGame).Day
                            .Data(2) = x
                            .Data(5) = glScheduleDB(iGame).Month
                        End With
                    End If
                End If
            End With
        Next x

        If jLog_Temp.Count > 0 Then
            ' Sorts an index array instead of the records: by month, then day, then batter sName.
            ' Month 6 day 3 lists before month 6 day 14, and two players on the same date follow
            ' their names.
            ReDim iSort(jLog_Temp.Count - 1)
            For x = 0 To jLog_Temp.Count - 1
                iSort(x) = x
            Next
            mDone = False
            Do
                mDone = True
                For ilugs = 0 To jLog_Temp.Count - 2
                    Dim iSwitch As Boolean = False
                    If jLog_Temp(iSort(ilugs)).Data(5) > jLog_Temp(iSort(ilugs + 1)).Data(5) Then iSwitch = True
                    If jLog_Temp(iSort(ilugs)).Data(5) = jLog_Temp(iSort(ilugs + 1)).Data(5) Then
                        If jLog_Temp(iSort(ilugs)).Data(1) > jLog_Temp(iSort(ilugs + 1)).Data(1) Then iSwitch = True
                    End If
                    If jLog_Temp(iSort(ilugs)).Data(5) = jLog_Temp(iSort(ilugs + 1)).Data(5) Then
                        If jLog_Temp(iSort(ilugs)).Data(1) = jLog_Temp(iSort(ilugs + 1)).Data(1) Then
                            If glBattersDB(CInt(jLog_Temp(iSort(ilugs)).Data(2))).sName > glBattersDB(CInt(jLog_Temp(iSort(ilugs + 1)).Data(2))).sName Then iSwitch = True
                        End If
                    End If
                    If iSwitch Then
                        iTemp = iSort(ilugs)
                        iSort(ilugs) = iSort(ilugs + 1)
                        iSort(ilugs + 1) = iTemp
                        mDone = False
                    End If
                Next ilugs
            Loop Until mDone = True
        End If

        iy = 0
        mNoSubs = -1

        'Now we can show what we have found, Note the current returns in Len (rows 1-9) and starters as well 0
        glSeasonW.stk_TeamTrack1.Children.Add(AddTeamHeader("Currently Unavailable"))

        AddGridTB(mGrid, "Player", Brushes.Black, 0, 1, "LB", 10)
        AddGridTB(mGrid, "Back", Brushes.Black, 0, 2, "CB", 10)

        If jLog_Temp.Count > 0 Then  'Mayb eno misseed lens

            For jj = 0 To jLog_Temp.Count - 1
                With jLog_Temp(iSort(jj))
                    ' Each player adds a row of ActualHeight/45 below the header row created by
                    ' SetGrid. mJ is the index of that new row.
                    AddGridRow(mGrid, glSeasonW.ActualHeight / 45)
                    mJ = mGrid.RowDefinitions.Count - 1
                    AddGridTB(mGrid, fGetFullName(glBattersDB(CInt(.Data(2))).UID), New SolidColorBrush(Color.FromRgb(32, 91, 176)), mJ, 1, "LZ", 10, , , "1:" & Right("0000" & Format(glBattersDB(CInt(.Data(2))).UID, ""), 4))
                    ' The Back column shows month/day of the return game, such as "6/14".
                    AddGridTB(mGrid, .Data(5) & "/" & .Data(1), Brushes.Black, mJ, 2, "C", 10)

                    ' Pitchers are labelled "P". Other players get the position 2 to 9 with the
                    ' highest RealF_T(1, position), ties going to the lower position. It is read
                    ' at offset 1 + (pos - 2) * 2, so 2 gives "C " and 6 gives "SS". With no games
                    ' anywhere the label is "-".
                    If fIsPitcher(CInt(.Data(2))) Then
                        AddGridTB(mGrid, "P", Brushes.Black, mJ, 0, "C", 10)
                    Else
                        mPosLast = 0
                        Dim mPosLastValue As Integer = 0
                        For k2 = 2 To 9
                            Dim iTemp1 As Integer = glBattersDB(CInt(.Data(2))).Stats.RealF_T(1, k2)
                            If iTemp1 > mPosLastValue Then
                                mPosLastValue = iTemp1
                                mPosLast = k2
                            End If
                        Next

                        If mPosLast = 0 Then
                            AddGridTB(mGrid, "-", Brushes.Black, mJ, 0, "C", 10)
                        Else
                            AddGridTB(mGrid, Mid("C 1B2B3BSSLFCFRF", 1 + (mPosLast - 2) * 2, 2), Brushes.Black, mJ, 0, "C", 10)
                        End If
                    End If
                End With
            Next jj

        Else    'No miss lens
            ' With nobody listed, a single "None" row is added so the section is not left empty.
            AddGridRow(mGrid, glSeasonW.ActualHeight / 45)
            AddGridTB(mGrid, "None", Brushes.Black, mGrid.RowDefinitions.Count - 1, 1, "L", 10)
        End If

        mGrid.Background = mGridColor
        mGrid.Background.Opacity = 0.1
        glSeasonW.stk_TeamTrack1.Children.Add(mGrid)


        glSeasonW.stk_TeamTrack1.Children.Add(AddTeamLink("TEAM AVAILABLILTY", 4))

    End Sub

    ''' <summary>
    ''' Shows up to nine game cards from iLast(0..8): slots 0 to 2 hold earlier team games, slot 3
    ''' the current game and slots 4 to 8 later games. Played games show the result and a boxscore
    ''' link. Unplayed games show a clickable date and both probable starters.
    ''' </summary>
    Sub ShowGames_T()
        Dim iLast(8) As Integer
        Dim iCurrent As Integer = 0
        Dim mMinus As Integer = 0
        Dim ii As Integer

        'Finally show the schedule
        glSeasonW.stk_TeamTrack2.Children.Add(AddTeamHeader("Recent/Upcoming Games"))

        'Determine current len
        For x = 1 To glScheduleDB.Count - 1
            With glScheduleDB(x)
                If .Archived = False Then iCurrent = x : Exit For
            End With
        Next x
        ' mMinus is the schedule index of the team's first non-archived game, or 0 when it has
        ' none.
        For x = 1 To glScheduleDB.Count - 1
            With glScheduleDB(x)
                If .Archived = False Then
                    If .Team(0) = glData.Team Or .Team(1) = glData.Team Then
                        mMinus = x : Exit For
                    End If
                End If
            End With
        Next x

        'Just make sure we have a starting point if no len
        If iCurrent = 0 Then iCurrent = glScheduleDB.Count - 1

        ReDim iLast(8)
        iLast(3) = mMinus

        ii = 2
        ' With no current game, the backward scan starts from the last entry and fills slots 4
        ' down to 0. The team's last five non-cancelled games end up in slots 0 to 4 in schedule
        ' order.
        If mMinus = 0 Then  'ok no len loaded so easy
            ii = 4
            mMinus = glScheduleDB.Count
        End If
        'Work up
        For ii2 = mMinus - 1 To 1 Step -1
            With glScheduleDB(ii2)
                If .Cancelled = False Then
                    If .Team(0) = glData.Team Or .Team(1) = glData.Team Then
                        iLast(ii) = ii2
                        ii = ii - 1
                        If ii < 0 Then Exit For
                    End If
                End If
            End With
        Next ii2

        ii = 4
        ' Walks forward from the current game into slots 4 to 8, again skipping cancelled games,
        ' and stops after slot 8.
        For ii2 = mMinus + 1 To glScheduleDB.Count - 1
            With glScheduleDB(ii2)
                If .Cancelled = False Then
                    If .Team(0) = glData.Team Or .Team(1) = glData.Team Then
                        iLast(ii) = ii2
                        ii = ii + 1
                        If ii = 9 Then Exit For
                    End If
                End If
            End With
        Next ii2

        ' Empty slots are skipped. Cards are added in slot order, so earlier schedule entries
        ' appear first.
        For x = 0 To 8
            If iLast(x) > 0 Then
                Dim mBDR As New Border
                mBDR.BorderBrush = New SolidColorBrush(glColours.Background)
                mBDR.BorderThickness = New Thickness(2)
                mBDR.CornerRadius = New CornerRadius(2)
                Dim mGrid As New Grid
                glSeasonW.stk_TeamTrack2.Children.Add(mBDR)
                mBDR.Child = mGrid
                mGrid.Background = mGridColor
                mGrid.Background.Opacity = 0.1

                mBDR.Margin = New Thickness(fGetMargin(2))

                With glScheduleDB(iLast(x))
                    Dim lSub As Integer = .Team(0)
                    Dim iWays As Integer = 0
                    Dim sTemp As String = "vs "
                    ' When this team is side 0, the opponent is side 1, iWays is 1 and the label
                    ' starts with "@ "; otherwise it starts with "vs ". Either way, Score(0, 1 -
                    ' iWays) is this team's runs and Score(0, iWays) the opponent's.
                    If .Team(0) = glData.Team Then lSub = .Team(1) : iWays = 1 : sTemp = "@ "

                    sTemp = sTemp & glTeamsDB(lSub).sName
                    SetGrid(mGrid, 3, 4, 0, "1111")


                    '---------------------------------------------------------------------
                    Dim sPicFile As String = fGetTeamLogo(lSub)
                    If sPicFile <> "" Then
                        If sPicFile <> "" Then
                            Try
                                Dim img_logo As New Image
                                Dim bmi As New BitmapImage(New Uri(glUserPath & "pictures\logos\" & sPicFile))
                                img_logo.Source = bmi
                                img_logo.Margin = New Thickness(1)
                                img_logo.VerticalAlignment = Windows.VerticalAlignment.Stretch
                                img_logo.Stretch = Stretch.Uniform
                                img_logo.MaxHeight = glSeasonW.ActualHeight / 20
                                img_logo.VerticalAlignment = Windows.VerticalAlignment.Center

                                Grid.SetRow(img_logo, 0)
                                Grid.SetColumn(img_logo, 0)
                                Grid.SetColumnSpan(img_logo, 1)
                                Grid.SetRowSpan(img_logo, 99)
                                mGrid.Children.Add(img_logo)
                            Catch
                                MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & sPicFile)
                            End Try
                        End If
                    End If

                    Dim mDate As String
                    mDate = fGetMonthName(.Month) & " " & fGetTH(.Day) & ", " & .Year

                    If .Archived Then
                        AddGridTB(mGrid, mDate, Brushes.Black, 0, 1, "L", 10, , 99)


                        ' A W needs strictly more runs, so a tied score shows L. If this team is
                        ' side 1 (iWays = 0) with Score(0,1) = 5 and Score(0,0) = 3, the card
                        ' shows "W" and "5-3".
                        If .Score(0, 1 - iWays) > .Score(0, iWays) Then
                            AddGridTB(mGrid, "W", Brushes.Black, 1, 1, "CB", 12)
                        Else
                            AddGridTB(mGrid, "L", Brushes.Black, 1, 1, "C", 11)
                        End If

                        AddGridTB(mGrid, .Score(0, 1 - iWays) & "-" & .Score(0, iWays), Brushes.Black, 1, 2, "CB", 12)
                        ' The boxscore tag is the schedule index followed by ":0", so entry 412
                        ' gives "412:0".
                        AddGridTB(mGrid, "Boxscore", New SolidColorBrush(Color.FromRgb(32, 91, 176)), 2, 1, "LX", 10, , 99, Format(iLast(x), "") & ":0")

                    Else
                        ' An unplayed game's date is tagged with the bare schedule index, the same
                        ' form TeamScheduleClick reads.
                        AddGridTB(mGrid, mDate, New SolidColorBrush(Color.FromRgb(32, 91, 176)), 0, 1, "LQ", 10, , 99, Format(iLast(x), ""))


                        ' Row 1 shows this team's probable starter from fGetSP, and row 2 the
                        ' opponent's. Each side passes its own team and side number.
                        Dim iLSPID As Integer = fGetSP(iLast(x), .Team(1 - iWays), 1 - iWays)
                        Dim sLSPText As String = ""
                        If iLSPID > 0 Then
                            Dim sSwitch As String = ""
                            ' The hand letter is "B" when Switch is set, otherwise "R" for Throws
                            ' 1 and "L" for Throws 2, and blank for any other value.
                            If glPitchersDB(iLSPID).Switch Then
                                sSwitch = "B"
                            Else
                                Select Case glPitchersDB(iLSPID).Throws
                                    Case 1
                                        sSwitch = "R"
                                    Case 2
                                        sSwitch = "L"
                                End Select
                            End If

                            sLSPText = "(" & sSwitch & ") " & glUIDDB(glPitchersDB(iLSPID).UID).fName
                            ' The season line comes from glPStatsP through the pitcher's PitchID:
                            ' Data(3) and Data(4) as a record, and Data(22) with "#.00", so 3.2
                            ' gives "3.20" and 0.5 gives ".50". A PitchID of 0 gives " 0-0)".
                            Dim ii1 As Integer = glUIDDB(glPitchersDB(iLSPID).UID).PitchID

                            If ii1 > 0 Then
                                sLSPText = sLSPText & " (" & Format(glPStatsP(ii1).Data(3, 0, 0), "")
                                sLSPText = sLSPText & "-" & Format(glPStatsP(ii1).Data(4, 0, 0), "")
                                sLSPText = sLSPText & ", " & Format(glPStatsP(ii1).Data(22, 0, 0), "#.00") & ")"
                            Else
                                sLSPText = sLSPText & " 0-0)"
                            End If

                            AddGridTB(mGrid, sLSPText, New SolidColorBrush(Color.FromRgb(32, 91, 176)), 1, 1, "LZI", 10, , 99, "1:" & Right("0000" & Format(glPitchersDB(iLSPID).UID, ""), 4))
                        End If

                        iLSPID = fGetSP(iLast(x), .Team(iWays), iWays)

                        sLSPText = ""
                        If iLSPID > 0 Then

                            Dim sSwitch As String = ""
                            If glPitchersDB(iLSPID).Switch Then
                                sSwitch = "B"
                            Else
                                Select Case glPitchersDB(iLSPID).Throws
                                    Case 1
                                        sSwitch = "R"
                                    Case 2
                                        sSwitch = "L"
                                End Select
                            End If


                            sLSPText = "(" & sSwitch & ") " & glUIDDB(glPitchersDB(iLSPID).UID).fName
                            Dim ii1 As Integer = glUIDDB(glPitchersDB(iLSPID).UID).PitchID

                            If ii1 > 0 Then
                                sLSPText = sLSPText & " (" & Format(glPStatsP(ii1).Data(3, 0, 0), "")
                                sLSPText = sLSPText & "-" & Format(glPStatsP(ii1).Data(4, 0, 0), "")
                                sLSPText = sLSPText & ", " & Format(glPStatsP(ii1).Data(22, 0, 0), "#.00") & ")"
                            Else
                                sLSPText = sLSPText & " 0-0)"
                            End If

                            AddGridTB(mGrid, sLSPText, New SolidColorBrush(Color.FromRgb(32, 91, 176)), 2, 1, "LZI", 10, , 99, "1:" & Right("0000" & Format(glPitchersDB(iLSPID).UID, ""), 4))
                        End If
                    End If
                    ' The opponent label goes in the top-right cell, tagged "1:" with the
                    ' opponent's team index padded to four digits.
                    AddGridTB(mGrid, sTemp & " ", New SolidColorBrush(Color.FromRgb(32, 91, 176)), 0, 3, "RBY", 10, , , "1:" & Right("0000" & Format(lSub, ""), 4))
                End With


            End If
        Next x


        glSeasonW.stk_TeamTrack2.Children.Add(AddTeamLink("FULL SCHEDULE", 2))
    End Sub

    ''' <summary>
    ''' Tag holds a schedule index. The current schedule date becomes that game's date, and the
    ''' start date is stepped back a day at a time until it reaches a Monday. A Thursday game steps
    ''' back three days, and a Monday game keeps its own date. DST is then set to 2 before the
    ''' schedule and its navigation are redrawn.
    ''' </summary>
    Sub TeamScheduleClick(sender As Object, e As MouseButtonEventArgs)
        Dim mGal As Integer = CInt(CType(sender, FrameworkElement).Tag)
        glMiscDB.dScheduleCurrent = ConvertDate(glScheduleDB(mGal).Day, glScheduleDB(mGal).Month, glScheduleDB(mGal).Year)
        glMiscDB.dScheduleStartDate = glMiscDB.dScheduleCurrent
        Dim iDate As Date = glMiscDB.dScheduleCurrent
        Dim iDate1 As Date
        Do While iDate.DayOfWeek <> DayOfWeek.Monday
            iDate1 = iDate
            iDate = iDate1.AddDays(-1)
        Loop
        glMiscDB.dScheduleStartDate = iDate
        glData.DST = 2
        '12/17/16
        ShowSchedule(False)
        ShowScheduleNav()
    End Sub

    ''' <summary>
    ''' Picks the team's highest FanRating game among the games its side wins by the score
    ''' comparison, where a tie counts as side 0 winning. Every schedule entry is scanned, archived
    ''' or not. The rating must be strictly above 0 and strictly above the best so far, so the first
    ''' of equal ratings is kept.
    ''' </summary>
    Sub Show_GOT()
        Dim mMax As Integer
        Dim mEntry As Integer
        'Find the Game of the Week
        mMax = 0
        For x = 1 To glScheduleDB.Count - 1
            With glScheduleDB(x)
                If .Team(0) = glData.Team Or .Team(1) = glData.Team Then
                    Dim iWhich As Integer = 0
                    If .Score(0, 1) > .Score(0, 0) Then iWhich = 1
                    If .FanRating > mMax And .Team(iWhich) = glData.Team Then
                        mMax = .FanRating : mEntry = x
                    End If
                End If
            End With
        Next x

        If mEntry > 0 Then
            Dim mGrid As New Grid
            mGrid.Background = mGridColor
            mGrid.Background.Opacity = 0.1
            mGrid.RowDefinitions.Add(New RowDefinition)
            mGrid.RowDefinitions.Add(New RowDefinition)
            mGrid.RowDefinitions.Add(New RowDefinition)
            mGrid.RowDefinitions.Add(New RowDefinition)
            mGrid.ColumnDefinitions.Add(New ColumnDefinition)
            mGrid.ColumnDefinitions.Add(New ColumnDefinition)
            mGrid.ColumnDefinitions.Add(New ColumnDefinition)
            ' Column 1 is made three times wider than the two logo columns, which take side 0 in
            ' column 0 and side 1 in column 2.
            mGrid.ColumnDefinitions(1).Width = New GridLength(3, GridUnitType.Star)

            Dim mImage As Image

            For x = 0 To 1
                Dim sPicFile As String = fGetTeamLogo(glScheduleDB(mEntry).Team(x))
                If sPicFile <> "" Then
                    Try
                        Dim bmImage As BitmapImage = New BitmapImage(New Uri(glUserPath & "pictures\logos\" & sPicFile))
                        mImage = New Image
                        With mImage
                            .Source = bmImage
                            .HorizontalAlignment = HorizontalAlignment.Right
                            .VerticalAlignment = Windows.VerticalAlignment.Stretch
                            .Margin = New Thickness(5, 2, 10, 2)
                            .MaxHeight = glSeasonW.ActualHeight / 20
                            Grid.SetRowSpan(mImage, 2)
                            Grid.SetColumn(mImage, x * 2)
                            mGrid.Children.Add(mImage)
                        End With
                    Catch
                        MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & sPicFile)
                    End Try
                End If
            Next x

            AddGridTB(mGrid, "Fan Rating " & Format(mMax, ""), Brushes.Black, 1, 1, "CB", 10)
            ' The description spans all three columns below the logos, and the boxscore link uses
            ' the "index:0" tag form that ShowGames_T uses.
            AddGridTB(mGrid, fGetGOWDescription(mEntry, False, True), Brushes.Black, 2, 0, "L.", 10, , 3)
            AddGridTB(mGrid, "Boxscore", New SolidColorBrush(Color.FromRgb(32, 91, 176)), 4, 0, "CX", 10, , 3, Format(mEntry, "") & ":0")

            Dim mTB As TextBlock = HighlightTB()
            mTB.FontWeight = FontWeights.Bold
            mTB.Text = "Game of the Season"

            glSeasonW.stk_TeamTrack5.Children.Add(AddTeamHeader("Game of the Season"))
            glSeasonW.stk_TeamTrack5.Children.Add(mGrid)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the module highlight arrays from glHighlightsDB, scanning from index 0, keeping
    ''' entries of this team with a positive Game and a mapped Type. The mapped rank is stored in
    ''' DayNumber, and mHighSort is then ordered by it. Resulting ranks: type 22 → 1, 31 → 2, 6 → 3,
    ''' 10 → 4, 1 → 5, 5 → 6, 25 → 7, 2 → 8, 3 and 23 → 9, and 4 → 10.
    ''' </summary>
    Sub SetHighLights_T()
        Dim mType As Integer
        Dim x As Integer
        Dim ASC As Boolean
        Dim mTemp As Integer

        'Get highlights for this team
        ReDim mHigh(0), mHighSort(0)
        mNoHigh = 0

        For x = 0 To glHighlightsDB.Count - 1
            With glHighlightsDB(x)
                If .Game > 0 Then
                    If .Team = glData.Team Then
                        mType = 0
                        ' Types 7, 8, 9, 24 and any value not listed keep mType 0, so they are
                        ' dropped.
                        Select Case glHighlightsDB(x).Type
                            Case 22 'hits
                                mType = 1
                            Case 31
                                mType = 2
                            Case 6
                                mType = 3
                            Case 10 'GSWO
                                mType = 4
                            Case 1 'hits 3+
                                mType = 5
                            Case 5
                                mType = 6
                            Case 4 'grand slams
                                mType = 10
                            Case 25 'pitching 12+
                                mType = 7
                            Case 2
                                mType = 8
                            Case 3
                                mType = 9
                            Case 23 '1 hitter
                                ' Type 23 is kept only when there is no second pitcher, and it
                                ' then shares rank 9 with type 3.
                                If glHighlightsDB(x).Pitchers(2) = 0 Then mType = 9
                            Case 7
                            Case 8
                            Case 9
                            Case 24
                        End Select

                        If mType > 0 Then
                            mNoHigh = mNoHigh + 1
                            ' Both arrays grow by one with Preserve, so the kept entries stay at
                            ' indexes 1 to mNoHigh, in the same slot of each array.
                            ReDim Preserve mHigh(mNoHigh)
                            ReDim Preserve mHighSort(mNoHigh)
                            mHigh(mNoHigh) = glHighlightsDB(x)
                            mHighSort(mNoHigh) = mNoHigh
                            mHigh(mNoHigh).DayNumber = mType
                        End If
                    End If
                End If
            End With
        Next x


        'Sort the highlights by their display order
        ASC = False
        Do
            ASC = True
            ' Bubble sort of the index array by ascending rank. Only strictly larger ranks are
            ' swapped, so highlights of equal rank keep their glHighlightsDB order.
            For x = 1 To mNoHigh - 1
                If mHigh(mHighSort(x)).DayNumber > mHigh(mHighSort(x + 1)).DayNumber Then
                    mTemp = mHighSort(x)
                    mHighSort(x) = mHighSort(x + 1)
                    mHighSort(x + 1) = mTemp
                    ASC = False
                End If
            Next x
        Loop Until ASC = True

    End Sub

    ''' <summary>
    ''' Adds one card per highlight to panel 5 in rank order. Each card has a headline header from
    ''' fWeek_HeadLine_T, a picture, a description from fGetHeadlineDescription and a boxscore link.
    ''' The loop bound UBound(mHighSort) equals mNoHigh because SetHighLights_T sizes the array to
    ''' it.
    ''' </summary>
    Sub Show_HighLightsT()
        Dim mTeam As Integer
        Dim iLogo As Boolean
        Dim x As Integer 'headlines
        Dim iUID As Integer

        iUID = 0

        For x = 1 To UBound(mHighSort)

            With mHigh(mHighSort(x))
                mTeam = .Team
                iLogo = True
                iUID = .UID
                ' Types 22 and 23 with a second pitcher get no picture, and with one pitcher they
                ' show the first pitcher instead of UID. Type 31 never gets a picture.
                Select Case .Type
                    Case 22, 23
                        If .Pitchers(2) > 0 Then
                            iLogo = False
                        Else
                            iUID = .Pitchers(1)
                        End If
                    Case 31
                        iLogo = False
                End Select

                Dim mGrid As New Grid
                mGrid.Margin = New Thickness(fGetMargin(2))

                mGrid.Background = mGridColor
                mGrid.Background.Opacity = 0.1
                mGrid.RowDefinitions.Add(New RowDefinition)
                mGrid.RowDefinitions.Add(New RowDefinition)
                mGrid.RowDefinitions.Add(New RowDefinition)
                mGrid.ColumnDefinitions.Add(New ColumnDefinition)
                mGrid.ColumnDefinitions.Add(New ColumnDefinition)
                mGrid.ColumnDefinitions(1).Width = New GridLength(4, GridUnitType.Star)

                If iLogo Then
                    Dim sPicFile As String = fGetPPic(iUID, mTeam)
                    If sPicFile <> "" Then
                        Try
                            Dim mImage = New Image
                            ' fGetPPic's result is used as the whole URI here, while logos are
                            ' joined to glUserPath and the pictures folder.
                            Dim bmImage As BitmapImage = New BitmapImage(New Uri(sPicFile))
                            With mImage
                                .Source = bmImage
                                .HorizontalAlignment = HorizontalAlignment.Left
                                .VerticalAlignment = VerticalAlignment.Top
                                .Margin = New Thickness(5, 2, 10, 2)
                                .MaxHeight = glSeasonW.ActualHeight / 12
                                Grid.SetRow(mImage, 1)
                                mGrid.Children.Add(mImage)
                            End With

                        Catch
                            MsgBox("Picture file error: " & sPicFile)
                        End Try
                    End If
                End If

                AddGridTB(mGrid, fGetHeadlineDescription(mHigh(mHighSort(x)), True), Brushes.Black, 1, 1, "L.^", 10)

                AddGridTB(mGrid, "Boxscore", New SolidColorBrush(Color.FromRgb(32, 91, 176)), 2, 0, "CX", 10, , 3, Format(.Game, "") & ":0")

                Dim mTB As TextBlock = HighlightTB()
                mTB.FontWeight = FontWeights.Bold
                mTB.Text = fWeek_HeadLine_T(x)

                ' The header text comes from a fresh call to fWeek_HeadLine_T. Each call draws a
                ' random line from RRT.xml, so the same highlight can show different text on each
                ' refresh.
                glSeasonW.stk_TeamTrack5.Children.Add(AddTeamHeader(fWeek_HeadLine_T(x)))
                glSeasonW.stk_TeamTrack5.Children.Add(mGrid)


            End With


        Next x
    End Sub

    ''' <summary>
    ''' iHigh is a position in the sorted order, not a raw mHigh index. The highlight Type picks the
    ''' section of RRT.xml, and fGetTeam_INI returns one random line from it with names filled in.
    ''' </summary>
    Public Function fWeek_HeadLine_T(iHigh As Integer) As String
        Dim iStatLine As String
        Dim bHit1 As Boolean

        With mHigh(mHighSort(iHigh))
            Select Case .Type
                Case 22
                    If .Pitchers(2) = 0 Then
                        ' A type 22 with one pitcher loads the game. If the load succeeds and the
                        ' pitcher is known, that pitcher is looked up on the winning side of
                        ' glGA(0), with ties going to side 0. A BF(0) of exactly 27 picks
                        ' Perfect_H, and anything else picks Hit0_H.
                        bHit1 = fLoad_GA(.Game)
                        If bHit1 = True And .Pitchers(1) > 0 Then
                            Dim iWhich As Integer = 0
                            If glGA(0).Team(1).Score > glGA(0).Team(0).Score Then iWhich = 1
                            If fFindStatsP(iWhich, .Pitchers(1)).BF(0) = 27 Then
                                iStatLine = fGetTeam_INI("Perfect_H", mHigh(mHighSort(iHigh)))
                            Else
                                iStatLine = fGetTeam_INI("Hit0_H", mHigh(mHighSort(iHigh)))
                            End If
                        Else
                            iStatLine = fGetTeam_INI("Hit0_H", mHigh(mHighSort(iHigh)))
                        End If
                    Else
                        ' A type 22 with a second pitcher uses the separate Hit0C_H section.
                        iStatLine = fGetTeam_INI("Hit0C_H", mHigh(mHighSort(iHigh)))
                    End If
                Case 31
                    iStatLine = fGetTeam_INI("TP_H", mHigh(mHighSort(iHigh)))
                Case 6
                    iStatLine = fGetTeam_INI("Cycle_H", mHigh(mHighSort(iHigh)))
                Case 10 'GSWO: 
                    iStatLine = fGetTeam_INI("GSWO_H", mHigh(mHighSort(iHigh)))
                Case 1 'hits 3+:
                    iStatLine = fGetTeam_INI("Hit_H", mHigh(mHighSort(iHigh)))
                Case 23 '1 hit 
                    iStatLine = fGetTeam_INI("Hit1_H", mHigh(mHighSort(iHigh)))
                Case 5 'RBI:
                    iStatLine = fGetTeam_INI("RBI_H", mHigh(mHighSort(iHigh)))
                Case 4 'grand slams
                    iStatLine = fGetTeam_INI("HR_H", mHigh(mHighSort(iHigh)))
                Case 25 'pitching 12+
                    iStatLine = fGetTeam_INI("K12_H", mHigh(mHighSort(iHigh)))
                Case 2
                    iStatLine = fGetTeam_INI("D_H", mHigh(mHighSort(iHigh)))
                Case 3
                    iStatLine = fGetTeam_INI("T_H", mHigh(mHighSort(iHigh)))
                Case 7
                Case 8
                Case 9
                Case 24
            End Select
        End With

        ' Types with no section, such as 7, 8, 9 and 24, leave iStatLine unset, so Nothing is
        ' returned.
        Return iStatLine

    End Function

    ''' <summary>
    ''' Reads RRT.xml into a list of lines on every call, finds the line that equals "[section]",
    ''' and collects the lines after it. fRand's result is used as a 1-based pick, so four lines and
    ''' a draw of 3 return jList(2). A missing or empty section returns Nothing. With sStop set, the
    ''' line is returned without placeholder replacement.
    ''' </summary>
    Function fGetTeam_INI(sSection As String, sHigh As c_HighlightsDB, Optional sStop As Boolean = False) As String
        Dim mLine As Integer
        Dim mCount As Integer
        Dim mText As String
        Dim mInput As New Collection(Of String)
        Dim jList As New Collection(Of String)

        sSection = "[" & sSection & "]"
        DeSerializeXml(mInput, glPath & "data\web\RRT.xml")

        For x = 0 To mInput.Count - 1
            If mInput(x) = sSection Then
                'Start reading
                For lug = x + 1 To mInput.Count - 1
                    ' The first line starting with "[" marks the next section and ends the
                    ' collection.
                    If Left(mInput(lug), 1) <> "[" Then jList.Add(mInput(lug)) Else Exit For
                Next
                Exit For
            End If
        Next

        mLine = jList.Count

        If mLine = 0 Then Exit Function

        mCount = fRand(mLine)
        mText = jList(mCount - 1)
        If sStop Then
            fGetTeam_INI = mText
        Else
            fGetTeam_INI = fTeamReplace(mText, sHigh)
        End If

    End Function

    ''' <summary>
    ''' Replaces placeholders in one headline line with names built from glUIDDB, the team's Name,
    ''' the park of the game and sHigh.Stat.
    ''' </summary>
    Function fTeamReplace(sText As String, sHigh As c_HighlightsDB) As String
        Dim iUID As Integer
        Dim sFirst As String
        Dim sLast As String
        Dim sBoth As String

        iUID = sHigh.UID
        ' If the highlight has no UID, the first pitcher is used. If both are 0, the result is
        ' Nothing, so the whole line is empty and not just the names; a triple play (type 31)
        ' names no player and goes on.
        If iUID = 0 Then iUID = sHigh.Pitchers(1)
        If iUID = 0 And sHigh.Type <> 31 Then Exit Function

        If sHigh.Type <> 31 Then
            sLast = Trim(glUIDDB(iUID).sName)
            sFirst = Trim(glUIDDB(iUID).cName)
            ' A first name containing a period is joined to the last name with no space. Any other
            ' first name gets one space between.
            If InStr(sFirst, ".") > 0 Then
                sBoth = sFirst & sLast
            Else
                sBoth = sFirst & " " & sLast
            End If

            sText = Replace(sText, "*PLAYER FULL NAME*", sBoth)
            sText = Replace(sText, "*PLAYER LAST NAME*", sLast)
            sText = Replace(sText, "*PLAYER FIRST NAME*", sFirst)
        End If
        ' fGetScheduleParkN is called only when the line has a *PARK* placeholder.
        If InStr(sText, "*PARK*") > 0 Then sText = Replace(sText, "*PARK*", fGetScheduleParkN(sHigh.Game))
        sText = Replace(sText, "*PLAYER TEAM*", Trim(glTeamsDB(sHigh.Team).Name))
        sText = Replace(sText, "*HITS*", Format(sHigh.Stat, ""))

        fTeamReplace = sText


    End Function

    ''' <summary>
    ''' Builds series standings from the whole schedule for exhibitions and playoffs. Each pair of
    ''' teams forms one series, whichever side hosts. It also rebuilds glTempStandings with wins,
    ''' losses, runs and PCT, then shows every series involving glData.Team with its score and
    ''' length.
    ''' </summary>
    Sub ShowPlayoff_T()
        Dim ii As Integer
        Dim iSeries(32, 4) As Integer  '0 = team1, 1 = team2, 2 = score1, 3 = score2
        Dim iNoSeries As Integer = 0
        Dim iPO As Integer
        Dim ix As Integer
        Dim idslug As String
        Dim mGrid As Grid


        ' glTempStandings gets fresh slots 1, 2 and 3 for each team. Only slots 1 and 3 are
        ' updated below, since i1 is always 1.
        ReDim glTempStandings(glTeamsDB.Count - 1, 3)

        For x = 1 To glTeamsDB.Count - 1
            glTempStandings(x, 1) = New c_StandingsDB
            glTempStandings(x, 2) = New c_StandingsDB
            glTempStandings(x, 3) = New c_StandingsDB
        Next x

        ' The first non-cancelled game between two teams opens a series and records its Round.
        ' Later games find it whichever side each team is on. The iSeries array holds up to 32
        ' series.
        For x = 1 To glScheduleDB.Count - 1
            With glScheduleDB(x)
                iPO = 0
                If .Cancelled = False Then
                    For ii = 1 To iNoSeries
                        If iSeries(ii, 0) = .Team(0) And iSeries(ii, 1) = .Team(1) Then
                            iPO = ii : Exit For
                        ElseIf iSeries(ii, 0) = .Team(1) And iSeries(ii, 1) = .Team(0) Then
                            iPO = ii : Exit For
                        End If
                    Next ii
                    If iPO = 0 Then
                        iNoSeries = iNoSeries + 1
                        iSeries(iNoSeries, 0) = .Team(0)
                        iSeries(iNoSeries, 1) = .Team(1)
                        iSeries(iNoSeries, 4) = .Round
                        iPO = iNoSeries
                    End If

                    If .Archived = True Then
                        Dim i1 As Integer = 1
                        Dim iWhich As Integer = 0
                        ' The side with more runs wins, and a tie counts as side 0. PCT is
                        ' recomputed after every game: a team at 3-1 gets 3 / 4 = 0.75.
                        If .Score(0, 1) > .Score(0, 0) Then iWhich = 1

                        'New add stats to year and total
                        glTempStandings(.Team(iWhich), i1).W += 1
                        glTempStandings(.Team(1 - iWhich), i1).l += 1
                        glTempStandings(.Team(0), i1).RW += .Score(0, 0)
                        glTempStandings(.Team(1), i1).RW += .Score(0, 1)
                        glTempStandings(.Team(0), i1).RL += .Score(0, 1)
                        glTempStandings(.Team(1), i1).RL += .Score(0, 0)
                        glTempStandings(.Team(iWhich), 3).W += 1
                        glTempStandings(.Team(1 - iWhich), 3).l += 1
                        glTempStandings(.Team(0), 3).RW += .Score(0, 0)
                        glTempStandings(.Team(1), 3).RW += .Score(0, 1)
                        glTempStandings(.Team(0), 3).RL += .Score(0, 1)
                        glTempStandings(.Team(1), 3).RL += .Score(0, 0)

                        glTempStandings(.Team(0), i1).PCT = glTempStandings(.Team(0), i1).W / (glTempStandings(.Team(0), i1).W + glTempStandings(.Team(0), i1).l)
                        glTempStandings(.Team(1), i1).PCT = glTempStandings(.Team(1), i1).W / (glTempStandings(.Team(1), i1).W + glTempStandings(.Team(1), i1).l)
                        glTempStandings(.Team(0), 3).PCT = glTempStandings(.Team(0), 3).W / (glTempStandings(.Team(0), 3).W + glTempStandings(.Team(0), 3).l)
                        glTempStandings(.Team(1), 3).PCT = glTempStandings(.Team(1), 3).W / (glTempStandings(.Team(1), 3).W + glTempStandings(.Team(1), 3).l)

                        ' Column 2 counts wins of the team stored first in the series (column 0),
                        ' and column 3 counts wins of the other team.
                        If iSeries(iPO, 0) = .Team(iWhich) Then
                            iSeries(iPO, 2) += 1
                        Else
                            iSeries(iPO, 3) += 1
                        End If
                    End If
                End If
            End With
        Next x

        Dim iCurrentRound As Integer = -1

        For ix = 1 To iNoSeries
            ' Only series with this team are drawn. Each gets a header with the round name, or
            ' "Exhibition Series" when the exhibition option is set.
            If iSeries(ix, 1) = glData.Team Or iSeries(ix, 0) = glData.Team Then
                If glSeasonOptions.Exhibition Then
                    glSeasonW.stk_TeamTrack1.Children.Add(AddTeamHeader("Exhibition Series"))
                Else
                    glSeasonW.stk_TeamTrack1.Children.Add(AddTeamHeader(glPlayoff.Round(iSeries(ix, 4))))
                End If
                iCurrentRound = iSeries(ix, 4)

                idslug = ""

                mGrid = New Grid

                glSeasonW.stk_TeamTrack1.Children.Add(mGrid)
                mGrid.Background = mGridColor
                mGrid.Background.Opacity = 0.1

                SetGrid(mGrid, 1, 5, 0, "51511")
                ' The team leading the series goes in columns 0 and 1 and the other in columns 2
                ' and 3. On an even score such as 2-2, the team whose Name sorts first takes the
                ' left columns.
                If iSeries(ix, 3) > iSeries(ix, 2) Then
                    AddGridTB(mGrid, fGetNameT(iSeries(ix, 1)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 0, "L", 10)
                    AddGridTB(mGrid, CStr(iSeries(ix, 3)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 1, "CB", 10)
                    AddGridTB(mGrid, fGetNameT(iSeries(ix, 0)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 2, "L", 10)
                    AddGridTB(mGrid, CStr(iSeries(ix, 2)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 3, "CB", 10)
                ElseIf iSeries(ix, 3) < iSeries(ix, 2) Then
                    AddGridTB(mGrid, fGetNameT(iSeries(ix, 1)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 2, "L", 10)
                    AddGridTB(mGrid, CStr(iSeries(ix, 3)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 3, "CB", 10)
                    AddGridTB(mGrid, fGetNameT(iSeries(ix, 0)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 0, "L", 10)
                    AddGridTB(mGrid, CStr(iSeries(ix, 2)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 1, "CB", 10)
                Else
                    If glTeamsDB(iSeries(ix, 0)).Name < glTeamsDB(iSeries(ix, 1)).Name Then
                        AddGridTB(mGrid, fGetNameT(iSeries(ix, 1)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 2, "L", 10)
                        AddGridTB(mGrid, CStr(iSeries(ix, 3)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 3, "CB", 10)
                        AddGridTB(mGrid, fGetNameT(iSeries(ix, 0)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 0, "L", 10)
                        AddGridTB(mGrid, CStr(iSeries(ix, 2)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 1, "CB", 10)
                    Else
                        AddGridTB(mGrid, fGetNameT(iSeries(ix, 1)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 0, "L", 10)
                        AddGridTB(mGrid, CStr(iSeries(ix, 3)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 1, "CB", 10)
                        AddGridTB(mGrid, fGetNameT(iSeries(ix, 0)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 2, "L", 10)
                        AddGridTB(mGrid, CStr(iSeries(ix, 2)), Brushes.Black, mGrid.RowDefinitions.Count - 1, 3, "CB", 10)
                    End If
                End If
                ' The series length is the total count of schedule entries in an exhibition, and
                ' otherwise glPlayoff.SeriesLength for the round.
                If glSeasonOptions.Exhibition Then
                    AddGridTB(mGrid, "(" & Trim(CStr(glScheduleDB.Count - 1)) & ")", Brushes.Black, mGrid.RowDefinitions.Count - 1, 5, "RI", 10)
                Else
                    AddGridTB(mGrid, "(" & CStr(glPlayoff.SeriesLength(iCurrentRound)) & ")", Brushes.Black, mGrid.RowDefinitions.Count - 1, 5, "RI", 10)
                End If
            End If
        Next ix


    End Sub

    ''' <summary>
    ''' Fills the border above the panels in team colours. It shows the logo, the team name, a
    ''' record line (unless mBlock is set), the manager's name and picture, and a combo box that
    ''' switches the page to another team.
    ''' </summary>
    Sub DisplayTeamTrackHeader()
        Dim bDR As Border

        bDR = glSeasonW.bdr_TeamTrack
        bDR.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        bDR.BorderThickness = New Thickness(1)
        bDR.BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 3))
        bDR.Margin = New Thickness(GetThickness(2))

        Dim mGrid As New Grid
        SetGrid(mGrid, 2, 5, 0, "15551")
        bDR.Child = mGrid

        AddGridTB(mGrid, glTeamsDB(glData.Team).Name, New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 1, "LB", 18, , 1)

        Dim sPicFile As String = fGetTeamLogo(glData.Team)
        If sPicFile <> "" Then
            Try
                Dim img_logo As New Image
                Dim bmi As New BitmapImage(New Uri(glUserPath & "pictures\logos\" & sPicFile))
                img_logo.Source = bmi
                img_logo.Margin = New Thickness(1)
                img_logo.VerticalAlignment = Windows.VerticalAlignment.Stretch
                img_logo.Stretch = Stretch.Uniform
                img_logo.MaxHeight = glSeasonW.ActualHeight / 15
                img_logo.VerticalAlignment = Windows.VerticalAlignment.Center

                Grid.SetRow(img_logo, 0)
                Grid.SetColumn(img_logo, 0)
                Grid.SetColumnSpan(img_logo, 1)
                Grid.SetRowSpan(img_logo, 2)
                mGrid.Children.Add(img_logo)
            Catch
                MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & sPicFile)
            End Try
        End If

        Dim sText As String = ""
        Dim jExhibition As Boolean = glMiscDB.Playoff Or glSeasonOptions.Exhibition
        ' Builds a line such as "40 - 30, .571, 3.5 GB - 2nd in the ...". PCT, GB and the division
        ' text are left out in exhibition or playoff mode, and GB is left out when it is not
        ' positive.
        If mBlock = False Then
            With glStandingsDB(glData.Team)
                sText = .W & " - " & .l & ", "
                If jExhibition = False Then
                    sText = sText & Format(.PCT, "#.000") & ", "
                    ' Half games are written by hand: 3.5 gives Int 3 plus ".5", a whole 4 gives
                    ' "4", and 0.5 gives "0.5".
                    If .GB > 0 Then
                        If .GB = 0.5 Then
                            sText = sText & "0.5"
                        ElseIf Int(.GB) = .GB Then
                            sText = sText & Format(.GB, "")
                        Else
                            sText = sText & Format(Int(.GB), "") & ".5"
                        End If
                        sText = sText & " GB - "
                    End If
                    sText = sText & fGetTH(.DivPos)

                    ' When the conference and division share a name, only the conference Name is
                    ' written. Otherwise the conference sName and the division name are followed
                    ' by "Division".
                    If glConfDB(glTeamsDB(glData.Team).Conf).Name = glDivDB(glTeamsDB(glData.Team).Div).Name Then
                        sText = sText & " in the " & glConfDB(glTeamsDB(glData.Team).Conf).Name & ". "
                    Else
                        sText = sText & " in the " & glConfDB(glTeamsDB(glData.Team).Conf).sName & " " & glDivDB(glTeamsDB(glData.Team).Div).Name & " Division. "
                    End If
                End If

                sText = sText & glParkDB(glTeamsDB(glData.Team).Park).PName(0) & ": "
                sText = sText & .HW & " - " & .HL & ", "
                sText = sText & "Road: "
                sText = sText & .RW & " - " & .RL & ", "
                sText = sText & "Last 10: "

                Dim iWon As Integer = 0
                Dim iLost As Integer = 0
                ' L10 is read one character at a time: "1" counts a win and "0" a loss, and any
                ' other character counts as neither. "1101100111" gives 7-3.
                For x As Integer = 1 To 10
                    If Mid(.L10, x, 1) = "1" Then iWon += 1
                    If Mid(.L10, x, 1) = "0" Then iLost += 1
                Next

                sText = sText & Format(iWon, "") & "-" & Format(iLost, "") & ", "
                sText = sText & "Streak: "
                ' A positive Streak is written as W and its value, and a negative one as L and its
                ' absolute value, so -3 gives "L3". A streak of 0 adds nothing.
                If .Streak > 0 Then
                    sText = sText & "W" & Format(.Streak, "")
                ElseIf .Streak < 0 Then
                    sText = sText & "L" & Format(0 - .Streak, "")
                End If

            End With
        End If
        AddGridTB(mGrid, sText, New SolidColorBrush(GetTeamColor(glData.Team, 1)), 1, 1, "LBI", 12, , 99)

        'Set up the trak team combo
        glSeasonW.g_TeamTrack.Background = New SolidColorBrush(Color.FromRgb(250, 250, 250))

        'Next is the manager
        Dim iVenue As Integer = 0
        Dim jMana As Integer = 0
        Dim jDays As Integer = 0
        ' iVenue, after GetManager, selects which Manager entry to use. A non-empty
        ' ManagerOverride replaces it entirely.
        GetManager(glData.Team, iVenue, jMana, jDays)
        Dim sManager As String = glTeamsDB(glData.Team).ManagerOverride
        If sManager = "" Then sManager = Trim(glTeamsDB(glData.Team).Manager(iVenue))
        ' The name is split on spaces. The first word goes in row 0. With three or more words, the
        ' second and third go in row 1 and any later words are dropped. "A B C D" shows "A" over
        ' "B C", and a single word leaves row 1 empty.
        Dim words() As String = Split(sManager, " ")
        AddGridTB(mGrid, words(0), New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 3, "R", 12, , 1)
        If UBound(words) > 1 Then
            AddGridTB(mGrid, words(1) & " " & words(2), New SolidColorBrush(GetTeamColor(glData.Team, 1)), 1, 3, "RB", 14, , 1)
        ElseIf UBound(words) > 0 Then
            AddGridTB(mGrid, words(1), New SolidColorBrush(GetTeamColor(glData.Team, 1)), 1, 3, "RB", 14, , 1)
        End If

        sPicFile = fGetManagerPicture(sManager, glTeamsDB(glData.Team).sName)
        If sPicFile <> "" Then
            If sPicFile <> "" Then
                Try

                    Dim img_logo As New Image
                    Dim bmi As New BitmapImage(New Uri(glUserPath & "pictures\Managers\" & sPicFile))
                    img_logo.Source = bmi
                    img_logo.Margin = New Thickness(1)
                    img_logo.VerticalAlignment = Windows.VerticalAlignment.Stretch
                    img_logo.Stretch = Stretch.Uniform
                    img_logo.MaxHeight = glSeasonW.ActualHeight / 15
                    img_logo.VerticalAlignment = Windows.VerticalAlignment.Center

                    Grid.SetRow(img_logo, 0)
                    Grid.SetColumn(img_logo, 4)
                    Grid.SetColumnSpan(img_logo, 1)
                    Grid.SetRowSpan(img_logo, 2)
                    mGrid.Children.Add(img_logo)
                Catch
                    MsgBox("Picture file error: " & glUserPath & "pictures\managers\" & sPicFile)
                End Try
            End If
        End If

        ' The guard is up from before the items are added until after SelectedIndex is set, so the
        ' selection that setting the index fires does not reload the page.
        mNoNo = True
        Dim iCount As Integer = 0
        Dim cmValue As New ComboBox
        Grid.SetColumn(cmValue, 3)
        Grid.SetRowSpan(cmValue, 1)
        mGrid.Children.Add(cmValue)
        cmValue.Items.Clear()
        cmValue.HorizontalAlignment = Windows.HorizontalAlignment.Left
        cmValue.Width = glSeasonW.ActualWidth / 8
        cmValue.Margin = New Thickness(GetThickness(8))
        cmValue.FontSize = GetFontSize(10)
        cmValue.Height = glSeasonW.ActualHeight / 35
        'Then the teams are simply by name......
        For x = 1 To glTeamsDB.Count - 1
            Dim jComboBoxItem As New ComboBoxItem
            jComboBoxItem.Content = Trim(fGetNameT(glTeamSort(x)))
            ' Items follow glTeamSort, which starts at 1, while combo indexes start at 0. The
            ' current team's position x therefore becomes index x - 1, and each item's Tag is its
            ' team index.
            If glData.Team = glTeamSort(x) Then iCount = x - 1
            jComboBoxItem.Tag = Format(glTeamSort(x), "")
            cmValue.Items.Add(jComboBoxItem)
        Next

        ' Because the header grid is rebuilt on every refresh, each refresh creates a new combo
        ' box and wires this handler to it.
        AddHandler cmValue.SelectionChanged, AddressOf TrackTeam_Changed

        cmValue.Margin = New Thickness(GetFontSize(5), 0, GetFontSize(5), 0)
        cmValue.SelectedIndex = iCount
        mNoNo = False
    End Sub

    ''' <summary>
    ''' Maps the selected combo index back through glTeamSort (index + 1), sets it as the current
    ''' team, closes the drop-down and rebuilds the whole page. sender is used late-bound. A
    ''' negative index, such as a cleared selection, is ignored.
    ''' </summary>
    Private Sub TrackTeam_Changed(sender As Object, e As SelectionChangedEventArgs)
        If mNoNo Then Exit Sub
        If sender.selectedindex < 0 Then Exit Sub
        glData.Team = glTeamSort(sender.SelectedIndex + 1)
        sender.IsDropDownOpen = False
        ShowTeamSummaryNew()
    End Sub

    ''' <summary>
    ''' Returns a full-width band in the team's second colour with a third-colour border and the
    ''' title centred in the first colour. Every section heading on the page is made here.
    ''' </summary>
    Function AddTeamHeader(text As String) As Border
        Dim mGrid As New Grid, mBDR As New Border

        With mBDR
            .Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
            .BorderThickness = New Thickness(1)
            .BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 3))
            .HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            .VerticalAlignment = Windows.VerticalAlignment.Stretch
            .Child = mGrid
        End With

        AddGridTB(mGrid, text, New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 0, "CB", 12)

        AddTeamHeader = mBDR
    End Function

    ''' <summary>
    ''' Shows the division table for the team's division, with W, L and GB columns, plus WC when
    ''' ShowWC is set. Team names are clickable and the current team's row is bold. Rows follow each
    ''' team's DivPos.
    ''' </summary>
    Sub ShowStandings_T()
        Dim ii As Integer
        Dim iTeam() As Integer
        Dim imin As Integer = 4
        Dim mMaxTeamInLeague As Integer
        Dim idslug As String
        Dim jOnClick As String

        Dim mGridStand = New Grid

        mGridStand.Background = mGridColor
        mGridStand.Background.Opacity = 0.1

        idslug = ""
        Dim iDiv As Integer = glTeamsDB(glData.Team).Div

        idslug = glConfDB(glDivDB(iDiv).Conf).Name
        ' The heading is the conference Name, with the division Name added when the conference and
        ' division short names differ.
        If glConfDB(glDivDB(iDiv).Conf).sName <> glDivDB(iDiv).sName Then idslug = idslug & " " & Trim(glDivDB(iDiv).Name)

        glSeasonW.stk_TeamTrack1.Children.Add(AddTeamHeader(idslug))


        ' imin is the last column index: 4 with the wild-card column and 3 without it. The team
        ' column is four times wider than each number column.
        If Not glSeasonOptions.ShowWC Then imin = 3

        Dim jColDef As ColumnDefinition
        For x = 0 To imin
            jColDef = New ColumnDefinition

            If x = 0 Then
                jColDef.Width = New GridLength(4, GridUnitType.Star)
            Else
                jColDef.Width = New GridLength(1, GridUnitType.Star)
            End If
            mGridStand.ColumnDefinitions.Add(jColDef)
        Next x
        mGridStand.RowDefinitions.Add(New RowDefinition)

        Dim iTitles() As String = Split("Team*W*L*GB*WC", "*")

        For x = 0 To imin
            Dim mJ As String = "BR"
            If x = 0 Then mJ = "LB"
            AddGridTB(mGridStand, iTitles(x), Brushes.Black, 0, x, mJ, 10)
        Next x
        ' iTeam is indexed by DivPos, so teams land in standing order. mMaxTeamInLeague counts the
        ' division's teams, and rows are read from 1 up to that count.
        ReDim iTeam(50)

        For x = 1 To glTeamsDB.Count - 1
            If glTeamsDB(x).Div = iDiv Then
                mMaxTeamInLeague = mMaxTeamInLeague + 1
                iTeam(glStandingsDB(x).DivPos) = x
            End If
        Next x

        jOnClick = ""
        For ii = 1 To mMaxTeamInLeague

            Dim jStt As String = ""
            If iTeam(ii) = glData.Team Then jStt = "B"

            mGridStand.RowDefinitions.Add(New RowDefinition)
            For lug = 0 To imin
                With glStandingsDB(iTeam(ii))
                    Select Case lug
                        Case 0
                            idslug = Trim(fGetNameT(iTeam(ii)))
                            jOnClick = "1:" & Right("0000" & Format(iTeam(ii), ""), 4)
                        Case 1
                            idslug = Format(.W, "")
                        Case 2
                            idslug = Format(.l, "")
                        Case 3
                            ' The division leader, with GB 0, shows "--". Halves are written the
                            ' same way as in the header, so 2.5 gives "2.5".
                            If .GB = 0 Then
                                idslug = "--"
                            ElseIf .GB = 0.5 Then
                                idslug = "0.5"
                            ElseIf Int(.GB) = .GB Then
                                idslug = Format(.GB, "")
                            Else
                                idslug = Format(Int(.GB), "") & ".5"
                            End If
                        Case 4
                            idslug = ""
                            ' The WC column looks up the team in glWC, where Data(0) is the team
                            ' and Data(1) its games back, formatted like GB. A team not found
                            ' leaves the cell blank.
                            For x = 1 To glWC.Count - 1
                                If glWC(x).Data(0) = iTeam(ii) Then
                                    If glWC(x).Data(1) = 0 Then
                                        idslug = "--"
                                    ElseIf glWC(x).Data(1) = 0.5 Then
                                        idslug = "0.5"
                                    ElseIf Int(glWC(x).Data(1)) = glWC(x).Data(1) Then
                                        idslug = Format(glWC(x).Data(1), "")
                                    Else
                                        idslug = Format(Int(glWC(x).Data(1)), "") & ".5"
                                    End If
                                    Exit For
                                End If
                            Next
                    End Select
                End With
                ' The name column uses style "LY" in blue and the rest "R" in black. "B" is
                ' appended to both for the current team.
                Dim sStyle As String = "R"
                If lug = 0 Then sStyle = "LY"
                If lug = 0 Then
                    AddGridTB(mGridStand, idslug, New SolidColorBrush(Color.FromRgb(32, 91, 176)), mGridStand.RowDefinitions.Count - 1, lug, sStyle & jStt, 10, , , jOnClick)

                Else
                    AddGridTB(mGridStand, idslug, Brushes.Black, mGridStand.RowDefinitions.Count - 1, lug, sStyle & jStt, 10, , , jOnClick)
                End If
            Next lug
        Next ii

        glSeasonW.stk_TeamTrack1.Children.Add(mGridStand)

    End Sub

    ''' <summary>
    ''' Returns a small centred link whose tag is the team index and iWhich joined by a colon: team
    ''' 7 with 3 gives "7:3".
    ''' </summary>
    Function AddTeamLink(sText As String, iWhich As Integer) As Grid
        Dim mGrid As New Grid

        AddGridTB(mGrid, sText, New SolidColorBrush(Color.FromRgb(32, 91, 176)), 0, 0, "CBM", 8, , , glData.Team & ":" & iWhich)
        AddTeamLink = mGrid
    End Function

    ''' <summary>
    ''' Splits a "team:which" tag into glData.Team and glData.TeamLink, sets TeamFrom to 1 and opens
    ''' main menu view 4. A TeamLink of 1 is changed to 3 with ForcePitchStats set, so "FULL
    ''' PITCHING STATS" opens the same target as batting stats with pitching forced on.
    ''' </summary>
    Sub TeamLink(sender As Object, e As RoutedEventArgs)
        Dim sLoad() As String = Split(CType(sender, FrameworkElement).Tag, ":")
        glData.TeamLink = Val(sLoad(1))
        glData.Team = Val(sLoad(0))

        If glData.TeamLink = 1 Then
            glData.TeamLink = 3
            glData.ForcePitchStats = True
        End If
        glData.TeamFrom = 1
        ShowMainMenu(4)
    End Sub

End Module
