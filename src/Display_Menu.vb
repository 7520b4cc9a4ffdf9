' Drives menu navigation for the season window: each Show*Menu routine records the chosen entry in
' glData, runs the matching display routine, and then restyles the numbered menu borders and
' labels it finds by name with FindName. The state in glData is shared by all of them. MainMenu,
' MainScreenMenu, PlayerScreenMenu and StadiumScreenMenu hold the current entry of each menu,
' TeamFrom and PlayerFrom hold return context, and HelpFrom, HelpMain and HelpChapter hold help
' context. Order matters when leaving a screen. ShowMainMenu and CheckClosingSeason first flush
' pending team usage and team renames while MainMenu still holds the old entry, and only then
' switch. UpdateTeamNameChange keeps lineup files on disk in step with edited team names.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input

Module Display_Menu
    'set up the main menu items on the main screen on the left
    Public Sub UpdateTeamNameChange()
        ' Index 0 of glTeamsDB is skipped, so teams live at 1 to Count-1. A team counts as renamed
        ' when its Name differs from the glTempTeamName entry at the same index. For each renamed
        ' team, three files under seasons\<glYear> are renamed if they exist: the RealLU .rlu
        ' file, the RealLU _F.rlu file and the SavedLU _LU.xml file. For example, team year 1927
        ' renamed from A to B moves RealLU\1927_A.rlu to RealLU\1927_B.rlu. A missing file is
        ' skipped and does not stop the other two.
        For iLoop As Integer = 1 To glTeamsDB.Count - 1
            If glTeamsDB(iLoop).Name <> glTempTeamName(iLoop) Then
                Dim OldFilePath As String = glUserPath & "seasons\" & glYear & "\RealLU\" & Format(glTeamsDB(iLoop).Year, "") & "_" & glTempTeamName(iLoop) & ".rlu"
                Dim NewFilePath As String = glUserPath & "seasons\" & glYear & "\RealLU\" & Format(glTeamsDB(iLoop).Year, "") & "_" & glTeamsDB(iLoop).Name & ".rlu"
                If IO.File.Exists(OldFilePath) = True Then
                    Rename(OldFilePath, NewFilePath)
                End If
                OldFilePath = glUserPath & "seasons\" & glYear & "\RealLU\" & Format(glTeamsDB(iLoop).Year, "") & "_" & glTempTeamName(iLoop) & "_F.rlu"
                NewFilePath = glUserPath & "seasons\" & glYear & "\RealLU\" & Format(glTeamsDB(iLoop).Year, "") & "_" & glTeamsDB(iLoop).Name & "_F.rlu"
                If IO.File.Exists(OldFilePath) = True Then
                    Rename(OldFilePath, NewFilePath)
                End If
                OldFilePath = glUserPath & "seasons\" & glYear & "\SavedLU\" & Format(glTeamsDB(iLoop).Year, "") & "_" & glTempTeamName(iLoop) & "_LU.xml"
                NewFilePath = glUserPath & "seasons\" & glYear & "\SavedLU\" & Format(glTeamsDB(iLoop).Year, "") & "_" & glTeamsDB(iLoop).Name & "_LU.xml"
                If IO.File.Exists(OldFilePath) = True Then
                    Rename(OldFilePath, NewFilePath)
                End If
            End If
        Next iLoop
        ' Runs once after the loop, whether or not any name differed.
        SetTempTeamNames()
    End Sub

    ''' <summary>
    ''' iD picks the season menu entry: 1 to 12 are screens, 13 is help and 99 is the box score. The
    ''' order of steps is significant. Pending data is flushed and backgrounds are chosen while
    ''' glData.MainMenu still holds the entry being left. MainMenu is overwritten only after that,
    ''' then the screen is drawn, and finally all 13 menu buttons are restyled around iD.
    ''' </summary>
    Public Sub ShowMainMenu(ByVal iD As Integer)
        Mouse.OverrideCursor = Cursors.Wait
        ' Help returns before any glData value changes, so MainMenu still names the screen that
        ' was showing.
        If iD = 13 Then
            ShowHelp()
            Exit Sub
        End If

        ' The label of entry 2 follows the same Playoff flag that case 2 uses to choose between
        ' the bracket and the standings.
        If glMiscDB.Playoff Then
            glSeasonW.FindName("lblmenu2").content = "Bracket"
        Else
            glSeasonW.FindName("lblmenu2").content = "Standings"
        End If
        If glSeasonOptions.Exhibition = True Then
            glSeasonW.FindName("bdrmenu2").visibility = Visibility.Collapsed
        Else
            glSeasonW.FindName("bdrmenu2").visibility = Visibility.Visible
        End If
        ' These calls look at the previous screen. TeamMenu above 0 means a team sub-screen was
        ' open, and MainMenu 6 means options were showing. Reselecting options also triggers the
        ' rename check.
        If glData.TeamMenu > 0 Then UpdateTeamData()
        If glData.TeamMenu = 7 Then UpdateTeamUsage()
        If glData.MainMenu = 6 Then UpdateTeamNameChange()
        ' TeamMenu is kept only when BoxScreen is 4 or the call comes back from a player screen.
        If glData.BoxScreen <> 4 And glData.PlayerFrom = 0 Then glData.TeamMenu = 0

        If glData.MainMenu = 6 Then CloseOptions()

        ' Schedule, teams and players leave dp_main and bdr_Main at other opacities (case 1 sets
        ' bdr_Main to 0.1), so they are reset before another screen draws.
        If glData.MainMenu = 4 Or glData.MainMenu = 5 Or glData.MainMenu = 1 Then
            glSeasonW.dp_main.Background.Opacity = 1
            glSeasonW.bdr_Main.Background.Opacity = 0
        End If
        ' On entering the schedule from another screen, the background follows the
        ' GraphicalSchedule option. On leaving the schedule for anything except the box score
        ' (99), it goes blank, so a box score opened over the schedule keeps its background.
        If glData.MainMenu <> 1 And iD = 1 Then
            If glUserOptions.GraphicalSchedule = True Then
                SetGraphicalBackground()
            Else
                SetBlankBackground()
            End If
        End If
        If glData.MainMenu = 1 And iD <> 1 And iD <> 99 Then
            SetBlankBackground()
        End If
        ' Assigned only here, after every check above that needed the old value. The main-screen
        ' and player sub-menus are zeroed so they no longer count as active.
        glData.MainMenu = iD
        glData.MainScreenMenu = 0
        glData.PlayerScreenMenu = 0
        ' In several cases, a nonzero PlayerFrom or TeamFrom means the call is returning from a
        ' player or team screen. In those cases the redraw is skipped so the earlier content
        ' stays, and the flags are then cleared. Each case also records the help location for its
        ' screen.
        Select Case glData.MainMenu
            Case 1 'schedule
                glSeasonW.bdr_Main.Background = New SolidColorBrush(Colors.Transparent)
                glSeasonW.bdr_Main.Background.Opacity = 0.1
                glSeasonW.dp_main.Background.Opacity = 1
                glSeasonW.dp_menu1.Background = New SolidColorBrush(Colors.Transparent)
                ' For example, arriving with PlayerFrom 3 skips ShowSchedule, and both flags are
                ' zero afterwards.
                If glData.PlayerFrom = 0 And glData.TeamFrom = 0 Then ShowSchedule(True)
                glData.PlayerFrom = 0
                glData.TeamFrom = 0
                glData.HelpFrom = 5
                glData.HelpMain = 2
                glData.HelpChapter = 1

            Case 2 'standings
                If glData.TeamFrom = 0 Then
                    If glMiscDB.Playoff Then
                        DisplayBracket()
                    Else
                        DisplayStandings(0)
                    End If
                End If
                glData.PlayerFrom = 0
                glData.TeamFrom = 0
                glData.HelpFrom = 6
                glData.HelpMain = 2
                glData.HelpChapter = 2

            Case 3 'stats
                SetBlankBackground()
                If glData.TeamFrom = 0 And glData.PlayerFrom = 0 Then
                    SetHeader(glSeasonW.bdrStats, glSeasonW.imgStatsLogo)
                    ShowMainStats(False)
                End If
                glData.TeamFrom = 0
                glData.PlayerFrom = 0
                glData.HelpFrom = 7
                glData.HelpMain = 2
                glData.HelpChapter = 3

            Case 4 'teams
                glSeasonW.dp_menu4.Background = New SolidColorBrush(Colors.Transparent)
                SetBlankBackground()
                ' A nonzero ForceTID wins once and is then cleared, so ForceTID 5 shows team 5 on
                ' this visit only. Otherwise, TeamLink 0 selects team 1, or TeamTrack when that is
                ' above 0. A nonzero TeamLink keeps whatever glData.Team already holds.
                If glData.PlayerFrom = 0 Then
                    If glData.ForceTID > 0 Then
                        glData.Team = glData.ForceTID
                        glData.ForceTID = 0
                    Else
                        If glData.TeamLink = 0 Then
                            glData.Team = 1
                            If glSeasonOptions.TeamTrack > 0 Then
                                glData.Team = glSeasonOptions.TeamTrack
                            End If
                        End If
                    End If
                    glData.AvShowing = 0
                    AddTeamCombo()
                    DisplayTeam(1)
                End If
                ' Only PlayerFrom is cleared here, so a nonzero TeamFrom survives and later hides
                ' the summary panel.
                glData.PlayerFrom = 0
                glData.HelpFrom = 13
                glData.HelpMain = 4
                glData.HelpChapter = 1

            Case 5 'players
                glSeasonW.dp_menu5.Background = Brushes.Transparent
                AddCombos()
                glData.HelpFrom = 11
                glData.HelpMain = 5
                glData.HelpChapter = 1

            Case 6 'options
                glData.FromStats = False
                ' ToOptions tells the options screen where it was opened from: 1 from the main
                ' screen, 2 from this season menu and 3 from the stadium. HelpChapter is left as
                ' it was.
                glData.ToOptions = 2
                glData.HelpFrom = 4
                glData.HelpMain = 3
                DisplayOptionsScreen()

            Case 7 'game
                glData.FromStats = False
                SetBlankBackground()
                InitializeGameSetup()

            Case 8 'highlights
                If glData.PlayerFrom = 0 Then
                    SetGraphicalBackground()
                    glData.FromStats = False
                    ShowHighlights()
                End If
                glData.TeamFrom = 0
                glData.PlayerFrom = 0
                glData.HelpFrom = 9
                glData.HelpMain = 2
                glData.HelpChapter = 5

            Case 9 'analysis
                glData.FromStats = False
                ShowAnalysis()

            Case 10 'round robin
                ' A schedule list holding only its index-0 slot has no games, so the call returns
                ' early. The cursor is reset here because the reset at the end of the routine is
                ' skipped. The menu buttons keep their old styling even though MainMenu is already
                ' 10.
                If glScheduleDB.Count = 1 Then
                    Mouse.OverrideCursor = Nothing
                    Exit Sub
                End If
                glData.HelpFrom = 12
                glData.HelpMain = 8
                glData.HelpChapter = 1
                ShowRR()

            Case 11 'transactions
                ShowTrading()
                glData.HelpFrom = 10
                glData.HelpMain = 2
                glData.HelpChapter = 6
            Case 12 'leaders
                If glData.TeamFrom = 0 And glData.PlayerFrom = 0 Then DisplayLeaders()
                glData.TeamFrom = 0
                glData.PlayerFrom = 0
                glData.HelpFrom = 8
                glData.HelpMain = 2
                glData.HelpChapter = 4

            ' Help (13) returns at the top, and any unlisted id falls through to the restyling
            ' with no screen drawn.
            Case 13

            Case 99
                DisplayBoxscore(False)

            Case Else

        End Select

        ' An unselected entry has a white background and text in the theme colour, and the
        ' selected entry inverts them. Entry 13 uses a white and dark red pair instead.
        Dim BorderBrush1 As SolidColorBrush = Brushes.White
        Dim BorderBrush2 As SolidColorBrush = New SolidColorBrush(glColours.Background)
        Dim Background2 As SolidColorBrush = New SolidColorBrush(glColours.Background)
        Dim Background1 As SolidColorBrush = Brushes.White

        ' This loop runs once and collapses only dp_menumain1.
        For iLoop As Integer = 1 To 1
            glSeasonW.FindName("dp_menumain" & Format(iLoop, "")).visibility = Visibility.Collapsed
        Next iLoop
        glSeasonW.dp_mnumain.Visibility = Visibility.Hidden
        glSeasonW.dp_help_main.Visibility = Visibility.Hidden
        ' The dp_menuN panel of the selected entry is shown and every other panel is collapsed;
        ' entry 13 has no panel here. With iD 99 no entry matches, so all twelve panels collapse
        ' and dp_boxscore is shown below instead.
        For iLoop As Integer = 1 To 13
        'main screen menu
            If iLoop = 13 Then
                glSeasonW.FindName("bdrmenu" & Format(iLoop, "")).borderbrush = Brushes.DarkRed
            Else
                glSeasonW.FindName("bdrmenu" & Format(iLoop, "")).borderbrush = BorderBrush2
            End If
            glSeasonW.FindName("lblmenu" & Format(iLoop, "")).fontsize = GetFontSize(11)
            If iLoop <> iD Then
                If iLoop = 13 Then
                    glSeasonW.FindName("bdrmenu" & Format(iLoop, "")).background = Brushes.White
                    glSeasonW.FindName("lblmenu" & Format(iLoop, "")).foreground = Brushes.DarkRed
                Else
                    glSeasonW.FindName("bdrmenu" & Format(iLoop, "")).background = Background1
                    glSeasonW.FindName("lblmenu" & Format(iLoop, "")).foreground = Background2
                    glSeasonW.FindName("dp_menu" & Format(iLoop, "")).visibility = Visibility.Collapsed
                End If
            Else
                If iLoop = 13 Then
                    glSeasonW.FindName("bdrmenu" & Format(iLoop, "")).background = Brushes.DarkRed
                    glSeasonW.FindName("lblmenu" & Format(iLoop, "")).foreground = Brushes.White
                Else
                    glSeasonW.FindName("bdrmenu" & Format(iLoop, "")).background = BorderBrush2
                    glSeasonW.FindName("lblmenu" & Format(iLoop, "")).foreground = BorderBrush1
                    glSeasonW.FindName("dp_menu" & Format(iLoop, "")).visibility = Visibility.Visible
                End If
            End If
        Next iLoop
        glSeasonW.FindName("bdrmenu" & Format(13, "")).visibility = Visibility.Visible
        ' This reads the From flags after the dispatch above. Most cases have cleared them by now,
        ' but case 4 leaves TeamFrom, and cases 5, 6, 7 and 9 leave both.
        If iD = 7 Or iD = 99 Or iD = 0 Or glData.PlayerFrom > 0 Or glData.TeamFrom > 0 Then
            glSeasonW.FindName("dp_mnusummary").visibility = Visibility.Collapsed
        Else
            glSeasonW.FindName("dp_mnusummary").visibility = Visibility.Visible
        End If

        ' Entry 9 (analysis) and its panel are hidden unless Test is set.
        If glData.Test = False Then
            glSeasonW.FindName("dp_menu9").visibility = Visibility.Collapsed
            glSeasonW.FindName("bdrmenu9").visibility = Visibility.Collapsed
        End If

        If iD = 99 Then
            glSeasonW.FindName("dp_boxscore").visibility = Visibility.Visible
        Else
            glSeasonW.FindName("dp_boxscore").visibility = Visibility.Collapsed
        End If
        glSeasonW.dp_stadium.Visibility = Visibility.Hidden
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' The blank and graphical backgrounds both load from glPath\pictures into dp_main, replacing
    ''' each other.
    ''' </summary>
    Public Sub SetBlankBackground()
        Dim sPath As String = glPath & "pictures\" & "Newbackground.png"
        LoadBackground(sPath, glSeasonW.dp_main)
    End Sub

    Public Sub SetGraphicalBackground()
        LoadBackground(glPath & "pictures\" & "Main_Title_New.jpg", glSeasonW.dp_main)
    End Sub

    ''' <summary>
    ''' Nothing happens while Lock is set. BlockAll is cleared before the same-entry check, so
    ''' reselecting the current entry only clears BlockAll and redraws nothing. Leaving draft or
    ''' pool (7, 8) hides the draft panel, and leaving options (2) closes them. Help (6) returns
    ''' before MainScreenMenu changes.
    ''' </summary>
    Public Sub ShowMainScreenMenu(ByVal iD As Integer)
        If glData.Lock = True Then Exit Sub
        glData.BlockAll = False

        If iD = glData.MainScreenMenu Then Exit Sub
        If glData.MainScreenMenu = 7 Or glData.MainScreenMenu = 8 Then glSeasonW.dp_Draft.Visibility = Visibility.Hidden
        If glData.MainScreenMenu = 2 Then
            CloseOptions()
        End If
        If iD = 6 Then
            ShowHelp()
            Exit Sub
        End If
        glData.SeasonCreation = 0

        ' MainMenu is zeroed here, so CheckClosingSeason afterwards takes its case 0 branch.
        glData.MainScreenMenu = iD
        glData.MainMenu = 0
        glData.PlayerScreenMenu = 0

        ' When SlideShow is on, the slide show runs only on entry 1 and is stopped for every other
        ' entry.
        Select Case glData.MainScreenMenu
            Case 1
                If glUserOptions.SlideShow = True Then
                    StartSlideShow()
                End If
            Case Else
                If glUserOptions.SlideShow = True Then
                    StopSlideShow()
                End If
        End Select

        Select Case glData.MainScreenMenu
            Case 1
                glData.HelpFrom = 1
                glData.HelpMain = 1
                glData.HelpChapter = 1
                ShowMainScreen()
                glSeasonW.dp_mnumain.Visibility = Visibility.Visible
                glSeasonW.dp_menumain1.Visibility = Visibility.Visible
                glSeasonW.dp_help_main.Visibility = Visibility.Hidden
                glSeasonW.dp_Create_Exhibition.Visibility = Visibility.Hidden

                ' Each season tile is 23% of the window height high, with width in the ratio
                ' 209:288. The usable width is the window width less one thirtieth. For example, a
                ' height of 900 gives 207, so a tile is 207/288*209 = 150.2, rounded to 150. A
                ' width of 1500 leaves 1450, and floor(1450/150) gives 9 tiles. Ten or more
                ' seasons then bring up the dropdown if ShowSeasonDD is on.
                Dim iHeight As Integer = CInt(glSeasonW.ActualHeight * 0.23)
                Dim iWidth As Integer = iHeight / 288 * 209

                Dim sglWidth As Single = CSng(glSeasonW.ActualWidth - (glSeasonW.ActualWidth / 30))
                Dim iWidthCount As Integer = CInt(Math.Floor(sglWidth / iWidth))
                If glSeasons.Count > iWidthCount And glUserOptions.ShowSeasonDD = True Then
                    glSeasonW.cmb_MainSeason.Visibility = Visibility.Visible
                Else
                    glSeasonW.cmb_MainSeason.Visibility = Visibility.Hidden
                End If

            Case 2
                glSeasonW.dp_Create_Exhibition.Visibility = Visibility.Hidden
                glSeasonW.dp_help_main.Visibility = Visibility.Hidden
                glData.MainScreenMenu = iD
                ' glYear is cleared only when OptionNo is 0. ToOptions 1 marks the options as
                ' opened from the main screen.
                If glData.OptionNo = 0 Then
                    glYear = ""
                End If
                glData.ToOptions = 1
                DisplayOptionsScreen()
            Case 3
                glSeasonW.dp_help_main.Visibility = Visibility.Hidden
                glData.HelpFrom = 2
                glData.HelpMain = 1
                glData.HelpChapter = 3
                ShowExhibition()
            Case 4
                glSeasonW.dp_help_main.Visibility = Visibility.Hidden
                glData.HelpFrom = 2
                glData.HelpMain = 1
                glData.HelpChapter = 4
                ShowCreateSeason()
            Case 5
                ShowCreatePlayoff()
                glData.HelpFrom = 2
                glData.HelpMain = 1
                glData.HelpChapter = 5
            Case 7
                ShowDraft()
                glData.HelpFrom = 15
                glData.HelpMain = 1
                glData.HelpChapter = 7

                ' The FirstDraft flag is shared by draft (7) and pool (8). Whichever opens first
                ' shows help chapter 6 once, and the flag is saved straight away. HelpChapter then
                ' stays at 6, not 7 or 8.
                If glUserOptions.FirstDraft = False Then
                    glData.HelpChapter = 6
                    ShowHelp()
                    glUserOptions.FirstDraft = True
                    SaveUserOptions()
                End If

            Case 8
                ShowPool()
                glData.HelpFrom = 15
                glData.HelpMain = 1
                glData.HelpChapter = 8

                If glUserOptions.FirstDraft = False Then
                    glData.HelpChapter = 6
                    ShowHelp()
                    glUserOptions.FirstDraft = True
                    SaveUserOptions()
                End If

        End Select

        Dim BorderBrush1 As SolidColorBrush = Brushes.White
        Dim BorderBrush2 As SolidColorBrush = New SolidColorBrush(glColours.Background)
        Dim Background2 As SolidColorBrush = New SolidColorBrush(glColours.Background)
        Dim Background1 As SolidColorBrush = Brushes.White

        ' This uses the same selected and unselected scheme as the season menu over 8 entries,
        ' with entry 6 (help) in dark red.
        For iLoop As Integer = 1 To 8
            'main screen menu
            glSeasonW.FindName("lblmenumain" & Format(iLoop, "")).fontsize = GetFontSize(11)
            If iLoop = 6 Then
                glSeasonW.FindName("bdrmenumain" & Format(iLoop, "")).borderbrush = Brushes.DarkRed
            Else
                glSeasonW.FindName("bdrmenumain" & Format(iLoop, "")).borderbrush = BorderBrush2
            End If
            If iLoop <> iD Then
                If iLoop = 6 Then
                    glSeasonW.FindName("bdrmenumain" & Format(iLoop, "")).background = Brushes.White
                    glSeasonW.FindName("lblmenumain" & Format(iLoop, "")).foreground = Brushes.DarkRed
                Else
                    glSeasonW.FindName("bdrmenumain" & Format(iLoop, "")).background = Background1
                    glSeasonW.FindName("lblmenumain" & Format(iLoop, "")).foreground = Background2
                End If
            Else
                If iLoop = 6 Then
                    glSeasonW.FindName("bdrmenumain" & Format(iLoop, "")).background = Brushes.DarkRed
                    glSeasonW.FindName("lblmenumain" & Format(iLoop, "")).foreground = Brushes.White
                Else
                    glSeasonW.FindName("bdrmenumain" & Format(iLoop, "")).background = BorderBrush2
                    glSeasonW.FindName("lblmenumain" & Format(iLoop, "")).foreground = BorderBrush1
                End If
            End If
        Next iLoop
        ' The season menu panels 1 to 12 are hidden on every main screen choice.
        For iLoop As Integer = 1 To 12
            glSeasonW.FindName("dp_menu" & Format(iLoop, "")).visibility = Visibility.Collapsed
        Next iLoop
        glSeasonW.dp_boxscore.Visibility = Visibility.Hidden

        ' The main-screen menu panel is made visible only when OptionNo is 0; otherwise its
        ' visibility is left unchanged.
        If glData.OptionNo = 0 Then
            glSeasonW.dp_mnumain.Visibility = Visibility.Visible
        End If
        glSeasonW.dp_mnusummary.Visibility = Visibility.Hidden
        glSeasonW.dp_stadium.Visibility = Visibility.Hidden
    End Sub


    ''' <summary>
    ''' The player is glData.PID. The first part settles glData.PlayerTeam, whose colours tint the
    ''' menu. The current PlayerTeam is kept only if a row in glBattersDB with this UID belongs to
    ''' it. Pitching rows are not checked, so a pitcher-only player always goes through the
    ''' fallbacks below.
    ''' </summary>
    Public Sub ShowPlayerScreenMenu(ByVal iD As Integer, Optional ByVal iGame As Integer = 0)
        'display the player menu

        Dim bTrue As Boolean = False
        For iLoop As Integer = 1 To glBattersDB.Count - 1
            If glBattersDB(iLoop).UID = glData.PID Then
                'find this player batting
                If glBattersDB(iLoop).Team = glData.PlayerTeam Then
                    bTrue = True
                    Exit For
                End If
            End If
        Next iLoop

        If bTrue = False Then
            'this player wasn't on the current team
            'try to find a hitting team
            glData.PlayerTeam = 0
            ' The fallbacks search TeamBT from slot 5 down to 0, then TeamPT from 5 down to 0.
            ' After that they search the ReverseID batting slots and then the pitching slots, each
            ' from 0 up. The first nonzero value wins, and each search runs only while PlayerTeam
            ' is still 0.
            For iLoop As Integer = 5 To 0 Step -1
                If glUIDDB(glData.PID).TeamBT(iLoop) > 0 Then
                    glData.PlayerTeam = glUIDDB(glData.PID).TeamBT(iLoop)
                    Exit For
                End If
            Next iLoop
        End If

        If glData.PlayerTeam = 0 Then
            'ok not this batting team... what about a pitching team
            For iLoop As Integer = 5 To 0 Step -1
                If glUIDDB(glData.PID).TeamPT(iLoop) > 0 Then
                    glData.PlayerTeam = glUIDDB(glData.PID).TeamPT(iLoop)
                    Exit For
                End If
            Next iLoop
        End If

        If glData.PlayerTeam = 0 Then
            'ohh this guy isn't even playing...
            For iLoop As Integer = 0 To 5
                If glUIDDB(glData.PID).ReverseID_BID(iLoop) > 0 Then
                    glData.PlayerTeam = glUIDDB(glData.PID).ReverseID_BT(iLoop)
                    Exit For
                End If
            Next iLoop
        End If

        If glData.PlayerTeam = 0 Then
            'ohh this guy really isn't even playing...
            For iLoop As Integer = 0 To 5
                If glUIDDB(glData.PID).ReverseID_PID(iLoop) > 0 Then
                    glData.PlayerTeam = glUIDDB(glData.PID).ReverseID_PT(iLoop)
                    Exit For
                End If
            Next iLoop
        End If

        ' HelpChapter is 1 for the view pages and 2 for the four edit pages. iGame reaches only
        ' the batting and pitching editors.
        glData.PlayerScreenMenu = iD
        glData.HelpChapter = 1
        Select Case glData.PlayerScreenMenu
            Case 1
                ShowPlayerHeader()
                ShowPlayerSummary(False)
            Case 2
                ShowPlayerB()
            Case 3
                ShowPlayerP()
            Case 4
                ShowGameLogB()
            Case 5
                ShowGameLogP()
            Case 6 'edit batting
                EditBatting(iGame)
                glData.HelpChapter = 2
            Case 7 'edit pitching
                EditPitching(iGame)
                glData.HelpChapter = 2
            Case 8 'edit fielding
                EditFielding()
                glData.HelpChapter = 2
            Case 9 'edit player
                EditPlayerRatings()
                glData.HelpChapter = 2
        End Select
        ' A player with no BatID loses the batting and batting-log entries (2, 4), and one with no
        ' PitchID loses entries 3 and 5.
        If glUIDDB(glData.PID).BatID = 0 Then
            glSeasonW.FindName("bdrmenuplayer2").visibility = Visibility.Collapsed
            glSeasonW.FindName("bdrmenuplayer4").visibility = Visibility.Collapsed
        Else
            glSeasonW.FindName("bdrmenuplayer2").visibility = Visibility.Visible
            glSeasonW.FindName("bdrmenuplayer4").visibility = Visibility.Visible
        End If
        If glUIDDB(glData.PID).PitchID = 0 Then
            glSeasonW.FindName("bdrmenuplayer3").visibility = Visibility.Collapsed
            glSeasonW.FindName("bdrmenuplayer5").visibility = Visibility.Collapsed
        Else
            glSeasonW.FindName("bdrmenuplayer3").visibility = Visibility.Visible
            glSeasonW.FindName("bdrmenuplayer5").visibility = Visibility.Visible
        End If
        ' Entries 6 to 9 are made visible here, and the loop below collapses them again according
        ' to the season options.
        glSeasonW.FindName("bdrmenuplayer6").visibility = Visibility.Visible
        glSeasonW.FindName("bdrmenuplayer7").visibility = Visibility.Visible
        glSeasonW.FindName("bdrmenuplayer8").visibility = Visibility.Visible
        glSeasonW.FindName("bdrmenuplayer9").visibility = Visibility.Visible

        ' Uses slot 0 of the team's BackColour, split into red, green and blue by fRGB_R, fRGB_G
        ' and fRGB_B. If every search above found nothing, PlayerTeam is 0 and the glTeamsDB(0)
        ' entry supplies the colour.
        Dim lBackColour As Long = glTeamsDB(glData.PlayerTeam).BackColour(0)
        Dim backColor = System.Windows.Media.Color.FromRgb(fRGB_R(lBackColour), fRGB_G(lBackColour), fRGB_B(lBackColour))
        Dim BorderBrush1 As SolidColorBrush = Brushes.White
        Dim BorderBrush2 As SolidColorBrush = New SolidColorBrush(backColor)
        Dim Background2 As SolidColorBrush = New SolidColorBrush(backColor)
        Dim Background1 As SolidColorBrush = Brushes.White

        For iLoop As Integer = 1 To 9
            'player screen menu
            glSeasonW.FindName("lblmenuplayer" & Format(iLoop, "")).fontsize = GetFontSize(11)
            glSeasonW.FindName("bdrmenuplayer" & Format(iLoop, "")).borderbrush = BorderBrush2
            If iLoop <> iD Then
                glSeasonW.FindName("bdrmenuplayer" & Format(iLoop, "")).background = Background1
                glSeasonW.FindName("lblmenuplayer" & Format(iLoop, "")).foreground = Background2
            Else
                glSeasonW.FindName("bdrmenuplayer" & Format(iLoop, "")).background = BorderBrush2
                glSeasonW.FindName("lblmenuplayer" & Format(iLoop, "")).foreground = BorderBrush1
            End If
            ' Entries 6 to 8 (the batting, pitching and fielding edits) depend on AllowEdits, and
            ' entry 9 (ratings) depends on AllowPlayerEdits.
            If iLoop > 5 And iLoop < 9 Then
                If glSeasonOptions.AllowEdits = False Then
                    glSeasonW.FindName("bdrmenuplayer" & Format(iLoop, "")).visibility = Visibility.Collapsed
                Else
                    glSeasonW.FindName("bdrmenuplayer" & Format(iLoop, "")).visibility = Visibility.Visible
                End If
            End If

            If iLoop = 9 Then
                If glSeasonOptions.AllowPlayerEdits = False Then
                    glSeasonW.FindName("bdrmenuplayer" & Format(iLoop, "")).visibility = Visibility.Collapsed
                Else
                    glSeasonW.FindName("bdrmenuplayer" & Format(iLoop, "")).visibility = Visibility.Visible
                End If
            End If

        Next iLoop

        ' The panel is cleared on every call so repeated calls never stack buttons. The Close
        ' button appears only when the player screen was opened from another screen.
        glSeasonW.stk_PlayerExit.Children.Clear()
        If glData.PlayerFrom > 0 Then
            glSeasonW.stk_PlayerExit.Children.Add(AddButton(" Close ", "", 52, 0, 0, True, False, False, False, 1, False, 0, 1))
        End If
    End Sub

    ''' <summary>
    ''' The help location is set before the help check, so it is in place even for entry 4. Leaving
    ''' options (3) closes them and clears ToOptions. Leaving the box score (2) while RTSBox is set
    ''' copies glRTS.ThisGame into RTSGame and clears RTSBox. There is no same-entry check, so
    ''' reselecting an entry runs it again.
    ''' </summary>
    Public Sub ShowStadiumScreenMenu(ByVal iD As Integer)
        glData.HelpFrom = 14
        glData.HelpMain = 6
        glData.HelpChapter = 1
        If iD = 4 Then
            'menu number 4 is help for the stadium screen
            ShowHelp()
            Exit Sub
        End If
        If glData.StadiumScreenMenu = 3 Then
            CloseOptions()
            glData.ToOptions = 0
        End If
        If glData.StadiumScreenMenu = 2 Then
            If glData.RTSBox = True Then
                glData.RTSGame = glRTS.ThisGame
                glData.RTSBox = False
            End If
        End If
        glData.StadiumScreenMenu = iD
        ' The background is paused whenever the box score or options cover the stadium view and
        ' resumed when entry 1 returns to it.
        Select Case glData.StadiumScreenMenu
            Case 1
                ResumeBackground()
                glSeasonW.dp_stadiumboxscore.Visibility = Visibility.Hidden
                glSeasonW.dp_StadiumOptions.Visibility = Visibility.Hidden
                glSeasonW.g_Stadium.Visibility = Visibility.Visible
            Case 2
                PauseBackground()
                DisplayBoxscore(True)
                glSeasonW.dp_stadiumboxscore.Visibility = Visibility.Visible
                glSeasonW.g_Stadium.Visibility = Visibility.Hidden
                glSeasonW.dp_StadiumOptions.Visibility = Visibility.Hidden
            Case 3
                PauseBackground()
                glData.ToOptions = 3
                DisplayOptionsScreen()
                glSeasonW.dp_stadiumboxscore.Visibility = Visibility.Hidden
                glSeasonW.g_Stadium.Visibility = Visibility.Hidden
                glSeasonW.dp_StadiumOptions.Visibility = Visibility.Visible
        End Select

        Dim BorderBrush1 As SolidColorBrush = Brushes.White
        Dim BorderBrush2 As SolidColorBrush = New SolidColorBrush(glColours.Background)
        Dim Background2 As SolidColorBrush = New SolidColorBrush(glColours.Background)
        Dim Background1 As SolidColorBrush = Brushes.White

        ' The 4 entries use the same colouring scheme, with entry 4 (help) in dark red.
        For iLoop As Integer = 1 To 4
            'stadium screen menu
            glSeasonW.FindName("lblmenustadium" & Format(iLoop, "")).fontsize = GetFontSize(11)
            If iLoop = 4 Then
                glSeasonW.FindName("bdrmenustadium" & Format(iLoop, "")).borderbrush = Brushes.DarkRed
            Else
                glSeasonW.FindName("bdrmenustadium" & Format(iLoop, "")).borderbrush = BorderBrush2
            End If
            If iLoop <> iD Then
                If iLoop = 4 Then
                    glSeasonW.FindName("bdrmenustadium" & Format(iLoop, "")).background = Brushes.White
                    glSeasonW.FindName("lblmenustadium" & Format(iLoop, "")).foreground = Brushes.DarkRed
                Else
                    glSeasonW.FindName("bdrmenustadium" & Format(iLoop, "")).background = Background1
                    glSeasonW.FindName("lblmenustadium" & Format(iLoop, "")).foreground = Background2
                End If
            Else
                If iLoop = 4 Then
                    glSeasonW.FindName("bdrmenustadium" & Format(iLoop, "")).background = Brushes.DarkRed
                    glSeasonW.FindName("lblmenustadium" & Format(iLoop, "")).foreground = Brushes.White
                Else
                    glSeasonW.FindName("bdrmenustadium" & Format(iLoop, "")).background = BorderBrush2
                    glSeasonW.FindName("lblmenustadium" & Format(iLoop, "")).foreground = BorderBrush1
                End If
            End If
        Next iLoop
    End Sub

    'diplay the standings menu
    Public Sub ShowStandingsMenu(ByVal Index As Integer)
        ' The menu is rebuilt from scratch each call. Each entry's Tag is its zero-based index,
        ' and the entry whose index equals Index is drawn inverted.
        With glSeasonW.stk_standings_menu
            .Children.Clear()

            Dim sMenu = "Standings:Wild Card:Head to Head:Championship"
            Dim sMenus() As String = Split(sMenu, ":")
            Dim iMenu As Integer = 3
            ' Championship (tag 3) is listed only when Champ is set.
            If glSeasonOptions.Champ = True Then iMenu = 4
            For iLoop As Integer = 1 To iMenu
                Dim Background1 As Brush = Brushes.White
                Dim Background2 As Brush = New SolidColorBrush(glColours.Background)
                Dim BorderBrush1 As Brush = New SolidColorBrush(glColours.Background)
                If iLoop - 1 = Index Then
                    Background1 = New SolidColorBrush(glColours.Background)
                    Background2 = Brushes.White
                End If
                ' Wild Card is left out when ShowWC is off, but the tags are not renumbered. For
                ' example, Champ on and ShowWC off gives tags 0, 2 and 3, so each tag still maps
                ' to the same standings view.
                If iLoop = 2 And glSeasonOptions.ShowWC = False Then
                    'skip this one rather than show it
                Else
                    .Children.Add(MenuBorder(Format(iLoop - 1, ""), sMenus(iLoop - 1), BorderBrush1, Background2, Background1, "STAND"))
                End If
            Next iLoop

            ' The 1st/2nd Half entry (tag 4) needs three things: SplitSchedule on, fewer than 1400
            ' schedule entries after index 0, and RealLU on.
            If glSeasonOptions.SplitSchedule = True And glScheduleDB.Count - 1 < 1400 Then
                Dim Background1 As Brush = Brushes.White
                Dim Background2 As Brush = New SolidColorBrush(glColours.Background)
                Dim BorderBrush1 As Brush = New SolidColorBrush(glColours.Background)
                If 4 = Index Then
                    Background1 = New SolidColorBrush(glColours.Background)
                    Background2 = Brushes.White
                End If
                If glSeasonOptions.RealLU = True Then
                    .Children.Add(MenuBorder(Format(4, ""), "1st/2nd Half", BorderBrush1, Background2, Background1, "STAND"))
                End If
            End If
        End With
    End Sub

    'we clicked on a standings menu
    Public Sub StandingsMenu_Click(sender As Object, e As MouseButtonEventArgs)
        ' Marking the event handled keeps the click from bubbling to parent elements. Val turns
        ' the Tag back into the index given to ShowStandingsMenu, and a Tag with no leading number
        ' yields 0, the main standings.
        e.Handled = True
        Dim Index As Integer = Val(CType(sender, FrameworkElement).Tag)
        DisplayStandings(Index)
    End Sub
    'if the season display is visible we need to change back to the main screen
    'oterwise we need to make sure some variables are set to default
    Public Function CheckClosingSeason() As Boolean
        ' The routine returns True when it has handled the close itself. It returns False only
        ' when none of the early conditions hold and MainMenu is 0 or outside the listed values.
        ' Pending team usage and renames are flushed first, as in ShowMainMenu.
        Dim bReturn As Boolean = False
        'if necessary update the player useage for this teams
        If glData.TeamMenu = 7 Then UpdateTeamUsage()
        If glData.MainMenu = 6 Then UpdateTeamNameChange()
        If glSeasonW.dp_help_main.Visibility = Visibility.Visible Then
            'go back to the main screen
            bReturn = True
        ElseIf glData.ScoreSetUp = True Or glData.OptionNo > 0 Then
            'we can do nothing at all here
            'dont want to do anything in score then jump out of this sub
            bReturn = True
        Else
            ' Options opened anywhere but the stadium are closed and count as handled. The Select
            ' below still runs afterwards.
            If glData.ToOptions > 0 And glData.StadiumScreenMenu <> 3 Then
                bReturn = True
                CloseOptions()
            End If
            Select Case glData.MainMenu
                Case 100, 101
                    'we can do nothing
                    'dont want to do anything in score then jump out of this sub
                    bReturn = True
                Case 99
                    'we don't want to exit this from here
                    'dont want to do anything in score then jump out of this sub
                    bReturn = True
                ' Leaving any season screen restores the graphical background, clears the return
                ' flags, records glYear as LastSeason and calls LoadSaveSeason. It then switches
                ' to the main screen, which sets MainMenu to 0, so a second call falls to case 0.
                Case 1 To 12
                    SetGraphicalBackground()
                    glSeasonW.dp_main.Background.Opacity = 1
                    glData.TeamFrom = 0
                    glData.PlayerFrom = 0
                    bReturn = True
                    glUserOptions.LastSeason = glYear
                    LoadSaveSeason()
                    glData.TeamMenu = 0
                    ShowMainScreenMenu(1)
                Case 0
                    SerializeXml(glUserOptions, glUserPath & "data\" & "useroptions.xml")
            End Select
        End If
        Return bReturn
    End Function
End Module
