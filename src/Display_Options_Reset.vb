' Builds the option panels of the season create/reset screen, applies each option toggle, and at
' reset time swaps in the chosen schedule file and re-maps parks for four specific season years.
' It also holds a schedule generator. SetUpSchedule lays out game-count boxes per division
' pairing, and RecalculateGames turns them into per-team totals. GenerateSchedule reads Series.txt
' and Schedule.txt, expands them through CreateSchedule, SetDiv and SetInter into mBaseSchedule,
' merges them into day groups with ExportSchedule, and BuildSchedule numbers the days and writes
' Schedule_Generated.txt. ImportSchedule can copy a saved format into that file instead, and
' ActuallyImportSchedule turns the file into glScheduleDB games through MapSchedule. These steps
' share module-level arrays, so SetUpSchedule must size them before the text-box handlers or
' GenerateSchedule run.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Module Display_Options_Reset
    ''' <summary>
    ''' Flags indexed 0 to 7 like the g0–g7 total labels. SetUpSchedule sets one for each label it
    ''' creates, and RecalculateGames writes only flagged labels, since FindName finds nothing for
    ''' the others.
    ''' </summary>
    Private mCapt() As Boolean
    ''' <summary>
    ''' Set by ImportSchedule and cleared by GenerateSchedule; ShowSeasonReset reads it to word the
    ''' notice about a pending Schedule_Generated.txt.
    ''' </summary>
    Private bImportSchedule As Boolean
    ''' <summary>
    ''' 1-based position in mSchedules of the format picked in the combo box. SetUpSchedule resets
    ''' it to 0, and selecting the first item sets it to 1.
    ''' </summary>
    Private mScheduleSel As Integer
    ''' <summary>
    ''' Game-count values from the boxes. Column 1 is the first conference and column 2 the second:
    ''' rows 1–4 are each division against itself, and rows 5–10 are the division pairs 1-2, 1-3,
    ''' 1-4, 2-3, 2-4 and 3-4. In column 3, row (a-1)*4+b holds first-conference division a against
    ''' second-conference division b.
    ''' </summary>
    Private mSchedGames(,) As Integer
    ''' <summary>
    ''' Names of saved formats in Season_C that passed fScheduleOK, stored from index 1; index 0
    ''' stays unused.
    ''' </summary>
    Private mSchedules() As String
    ''' <summary>
    ''' Per division slot: column 0 is the team count, and column 1 is the number of teams in all
    ''' earlier slots. Column 1 is the offset that turns a position inside a division into a
    ''' league-wide team number. Slots 1–4 are first-conference divisions and 5–8 second-conference
    ''' ones.
    ''' </summary>
    Private mSchedTeams(,) As Integer
    ''' <summary>
    ''' Raw box values indexed by each box's Tag: 0–9 for the first conference, 10–19 for the
    ''' second, 20–35 for interleague.
    ''' </summary>
    Private mGames() As Integer
    Private mNoConf As Integer
    Private mNODiv As Integer
    Private mNOTeams As Integer
    Private mConfNames() As String
    Private mDivNames() As String
    Private mConfNamesS() As String
    Private mDivNamesS() As String
    ''' <summary>
    ''' Rows of Data\Schedule.txt. Column 0 is a round number, columns 1 and 2 are two team
    ''' positions, and column 3 is the team count the row belongs to; CreateSchedule picks rows
    ''' whose column 3 equals a division's size.
    ''' </summary>
    Private mSchedule(,) As Integer
    ''' <summary>
    ''' Number of rows filled in mMainSchedule; ExportSchedule grows both together.
    ''' </summary>
    Private mScheduleNo As Integer
    ''' <summary>
    ''' Schedule choice captured when the panel is first shown. ActualReset_Click compares it with
    ''' the current options to decide whether ChangeSchedule must replace schedule.re4.
    ''' </summary>
    Private mOldAS As Boolean = False
    Private mOldAP As Boolean = False
    ''' <summary>
    ''' Expanded games before merging. Index 1 is an entry number, and index 2 the field: 0 the
    ''' sequence number, 1 the game within its series, 2 and 3 the two team numbers. Index 3 is the
    ''' slot (1–4 within division, 5–10 division pairs, or 1–16 interleague), and index 4 the
    ''' conference column, 3 for interleague. Unused entries keep sequence number 0 and are never
    ''' matched by ExportSchedule, whose counters start at 1.
    ''' </summary>
    Private mBaseSchedule(,,,) As Integer
    ''' <summary>
    ''' One column per merged game: row 1 is the day group from ExportSchedule, row 2 the game
    ''' number within its series, rows 3 and 4 the two teams, and row 5 the final day number set by
    ''' BuildSchedule.
    ''' </summary>
    Private mMainSchedule(,) As Integer
    Private mSeries() As String
    Private mThisSeries As Integer
    Private mThisSchedule As Integer
    Private mFileN As String
    ''' <summary>
    ''' Mirrors the name box as typed; BuildSchedule copies its trimmed value into mFileN and saves
    ''' a reusable format only when that is not empty.
    ''' </summary>
    Private mSaveFN As String

    ''' <summary>
    ''' Handles the option check boxes. The sender's Tag names the option to flip, and the same
    ''' strings are used as tags when ShowSeasonReset builds the boxes.
    ''' </summary>
    Public Sub Reset_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        Dim S As String = CStr(CType(sender, CheckBox).Tag)
        ' The season folder is created first because several cases pass SeasonOptions.xml inside
        ' it to LSxml straight away; the remaining toggles change only the in-memory options.
        CreateDir(glUserPath & "seasons\" & Trim(glYear))
        Select Case S
            Case "RAFTTop"
                glSeasonOptions.RAFTTop = Not (glSeasonOptions.RAFTTop)
                LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
            Case "RAFTUsage"
                glSeasonOptions.RAFTUsage = Not (glSeasonOptions.RAFTUsage)
                LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
            Case "RealLU"
                ' Real lineups need real transactions, so switching RealLU on switches RealTrans
                ' on; the RealTrans case applies the reverse rule.
                glSeasonOptions.RealLU = Not (glSeasonOptions.RealLU)
                If glSeasonOptions.RealLU Then glSeasonOptions.RealTrans = True
            Case "RealTrans"
                glSeasonOptions.RealTrans = Not (glSeasonOptions.RealTrans)
                If Not (glSeasonOptions.RealTrans) Then glSeasonOptions.RealLU = False
            Case "AsPlayed"
                ' As-played and as-scheduled exclude each other: switching either on clears the
                ' other, though both can end up off.
                glSeasonOptions.AsPlayed = Not (glSeasonOptions.AsPlayed)
                If glSeasonOptions.AsPlayed Then glSeasonOptions.AsScheduled = False
            Case "AsScheduled"
                glSeasonOptions.AsScheduled = Not (glSeasonOptions.AsScheduled)
                If glSeasonOptions.AsScheduled Then glSeasonOptions.AsPlayed = False
            Case "MissedGames"
                ' The missed-game rule and 25 man rosters exclude each other the same way.
                glSeasonOptions.MissedGames = Not (glSeasonOptions.MissedGames)
                If glSeasonOptions.MissedGames Then glSeasonOptions.Roster25 = False
            Case "Roster25"
                glSeasonOptions.Roster25 = Not (glSeasonOptions.Roster25)
                If glSeasonOptions.Roster25 Then glSeasonOptions.MissedGames = False
            Case "Generate"
                glSeasonOptions.Generate = Not (glSeasonOptions.Generate)
            Case "Keep_Profiles"
                glSeasonOptions.Keep_Profiles = Not (glSeasonOptions.Keep_Profiles)
                LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
            Case "Keep_Starts"
                glSeasonOptions.Keep_Starts = Not (glSeasonOptions.Keep_Starts)
                LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
            Case "Reset_Usage"
                glSeasonOptions.Reset_Usage = Not (glSeasonOptions.Reset_Usage)
                LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
        End Select

        ' With real transactions on, the usage and roster options that ShowSeasonReset hides under
        ' RealTrans are forced off, so hidden settings do not stay active.
        If glSeasonOptions.RealTrans Then
            glSeasonOptions.MissedGames = False
            glSeasonOptions.Usage_Force = False
            glSeasonOptions.StrictRotation = False
            glSeasonOptions.Roster25 = False
        End If

        ' Only the Generate toggle rebuilds the schedule panel. The snapshot of the schedule
        ' choice taken at first display is kept.
        Dim bOldAS As Boolean = mOldAS
        Dim bOldAP As Boolean = mOldAP
        ' With bFirst True, ShowSeasonReset would rewrite mOldAS and mOldAP from the current
        ' options and hide the change from ActualReset_Click; restoring them keeps the comparison
        ' against the first display.
        ShowSeasonReset(S = "Generate")
        mOldAS = bOldAS
        mOldAP = bOldAP
    End Sub

    ''' <summary>
    ''' Rebuilds the option panels from current state. bFirst True also snapshots the schedule
    ''' choice and rebuilds the generator panel stk_options3, except for playoffs and exhibition
    ''' seasons; otherwise that panel is left untouched, so values typed in it stay.
    ''' </summary>
    Public Sub ShowSeasonReset(ByVal bFirst As Boolean)

        Dim g1 As New Grid
        Dim s1 As StackPanel
        Dim x As Integer

        ' Panels 1 and 2 are cleared every call because each call appends all of their groups
        ' again.
        glSeasonW.stk_options1.Children.Clear()
        glSeasonW.stk_options2.Children.Clear()

        If bFirst Then
            mOldAS = glSeasonOptions.AsScheduled
            mOldAP = glSeasonOptions.AsPlayed
            glSeasonW.stk_options3.Children.Clear()
            If Not (glMiscDB.Playoff) And Not (glSeasonOptions.Exhibition) Then SetUpSchedule()
        End If

        ' Groups appear only when their data exists: a count above 1 means at least one record
        ' past index 0, which the loops here leave unused.
        If glRLUDB.Count > 1 Then
            g1 = CType(AddGridStructureOption("Player Availability", glSeasonW.stk_options1, glSeasonW, 0, False, False), Grid)
            g1.Children.Add(GetOptionsCheckbox(g1, "Real Lineups", "RealLU", 1, True, False))
            g1.Children.Add(GetOptionsCheckbox(g1, "Real Transactions", "RealTrans", 1, True, False))
        End If

        ' Radio buttons carry their choice 1–4 as Tag; multiteam_Checked stores it in Trades, and
        ' IsChecked marks the saved choice.
        If glTransactionsDB.Count <> 1 Or glTradesDB.Count <> 1 Then
            g1 = CType(AddGridStructureOption("Multi-Team Players", glSeasonW.stk_options1, glSeasonW, 0, False, False), Grid)
            For x = 1 To 4
                s1 = GetOptionsStackPanel(g1)
                Dim sString As String = ""
                Select Case x
                    Case 1 : sString = "Use actual trades"
                    Case 2 : sString = "Keep on original team"
                    Case 3 : sString = "Place on final team"
                    Case 4 : sString = "Place on highest usage team"
                End Select
                Dim RB As RadioButton = GetOptionsRadioButton(sString)
                RB.Tag = Format(x, "")
                RB.GroupName = "multiteam"
                RB.IsChecked = (glSeasonOptions.Trades = x)
                AddHandler RB.Checked, AddressOf multiteam_Checked
                s1.Children.Add(RB)
            Next x
        End If


        ' Shown only when both the as-played and as-scheduled schedule files exist in the season
        ' folder.
        If File.Exists(glUserPath & "seasons\" & Trim(glYear) & "\Schedule_AP.re4") And File.Exists(glUserPath & "seasons\" & Trim(glYear) & "\Schedule_AS.re4") Then
            g1 = CType(AddGridStructureOption("Schedule Options", glSeasonW.stk_options1, glSeasonW, 0, False, False), Grid)
            If File.Exists(glUserPath & "seasons\" & Trim(glYear) & "\Schedule_AP.re4") Then g1.Children.Add(GetOptionsCheckbox(g1, "As played schedule", "AsPlayed", 1, True, False))
            If File.Exists(glUserPath & "seasons\" & Trim(glYear) & "\Schedule_AS.re4") Then g1.Children.Add(GetOptionsCheckbox(g1, "As scheduled schedule", "AsScheduled", 1, True, False))
        End If

        If fTeamSpecific() Then
            g1 = CType(AddGridStructureOption("Player Cards", glSeasonW.stk_options1, glSeasonW, 0, False, False), Grid)
            g1.Children.Add(GetOptionsCheckbox(g1, "Team specific player cards", "SplitCards", 1, False, False))
        End If

        ' OptionNo 1 marks season creation, which adds the DH options; reset mode skips them.
        If glData.OptionNo = 1 Then
            If glMiscDB.Playoff Then
                'Playoff options
                g1 = CType(AddGridStructureOption("Playoff Options", glSeasonW.stk_options1, glSeasonW, 0, False, False), Grid)

                ' DH choice 1–3 is carried in the Tag and stored by DH_Checked.
                For x = 1 To 3
                    s1 = GetOptionsStackPanel(g1)
                    Dim sString As String = ""
                    Select Case x
                        Case 1 : sString = "DH by Original Team"
                        Case 2 : sString = "DH for All Teams"
                        Case 3 : sString = "No DH Rule"
                    End Select
                    Dim RB As RadioButton = GetOptionsRadioButton(sString)
                    RB.Tag = Format(x, "")
                    RB.GroupName = "dh"
                    RB.IsChecked = (glSeasonOptions.DH = x)
                    AddHandler RB.Checked, AddressOf DH_Checked
                    s1.Children.Add(RB)
                Next x
                g1.Children.Add(GetOptionsCheckbox(g1, "Split Playoff Bracket", "SplitBracket", 4, False, False))

            Else
                g1 = CType(AddGridStructureOption("Designated Hitter Options", glSeasonW.stk_options1, glSeasonW, 0, False, False), Grid)

                'Regular season options
                For x = 1 To glConfDB.Count - 1
                    ' One box per conference, tagged with the conference index. Checked and
                    ' Unchecked both go to DHC_Checked, which flips the stored value, so box and
                    ' data stay in step as long as DH starts at 0 or 1.
                    s1 = GetOptionsStackPanel(g1)
                    Dim sString As String = ""
                    sString = glConfDB(x).Name & " use DH rule"
                    Dim CB As New CheckBox
                    CB.Foreground = Brushes.Black
                    CB.VerticalAlignment = VerticalAlignment.Bottom
                    CB.Margin = New Thickness(6)
                    Dim TB As New TextBlock
                    TB.TextWrapping = TextWrapping.Wrap
                    TB.FontSize = GetFontSize(12, False)
                    TB.TextWrapping = TextWrapping.Wrap
                    TB.VerticalAlignment = VerticalAlignment.Center
                    TB.TextAlignment = TextAlignment.Left
                    TB.Text = sString
                    CB.Content = TB
                    CB.Tag = Format(x, "")
                    CB.IsChecked = (glConfDB(x).DH = 1)
                    AddHandler CB.Checked, AddressOf DHC_Checked
                    AddHandler CB.Unchecked, AddressOf DHC_Checked
                    s1.Children.Add(CB)
                Next x
            End If
        End If

        g1 = CType(AddGridStructureOption("Other Options", glSeasonW.stk_options1, glSeasonW, 0, False, False), Grid)
        g1.Children.Add(GetOptionsCheckbox(g1, "Delete import directory", "Delete_Import", 1, False, False))

        g1 = CType(AddGridStructureOption("Team Management", glSeasonW.stk_options2, glSeasonW, 0, False, False), Grid)
        g1.Children.Add(GetOptionsCheckbox(g1, "Keep manager profile settings", "Keep_Profiles", 1, True, False))
        g1.Children.Add(GetOptionsCheckbox(g1, "Keep pitcher starts", "Keep_Starts", 1, True, False))

        g1.Children.Add(GetOptionsCheckbox(g1, "Reset usage", "Reset_Usage", 1, True, False))
        g1.Children.Add(GetOptionsCheckbox(g1, "All-Franchise usage", "RAFTUsage", 1, True, False))
        If File.Exists(glUserPath & "Seasons\" & glYear & "\RAFTUsage.txt") Then
        End If

        g1 = CType(AddGridStructureOption("Usage Options", glSeasonW.stk_options2, glSeasonW, 0, False, False), Grid)
        ' Hidden under real transactions, matching the values Reset_Click forces off.
        If Not (glSeasonOptions.RealTrans) Then
            g1.Children.Add(GetOptionsCheckbox(g1, "Missed game rule", "MissedGames", 1, True, False))
            g1.Children.Add(GetOptionsCheckbox(g1, "Force top player usage", "Usage_Force", 1, False, False))
            g1.Children.Add(GetOptionsCheckbox(g1, "Strict rotation", "StrictRotation", 1, False, False))
        End If

        s1 = GetOptionsStackPanel(g1)
        AddStkTB(s1, "Usage Games", 0, "$--", "")
        s1.Children.Add(GetOptionsTextBox(s1, "Usage_Games", 1, 50, False, 0, ""))


        g1 = CType(AddGridStructureOption("25 Man Roster Options", glSeasonW.stk_options2, glSeasonW, 0, False, False), Grid)
        ' Roster limits are hidden under real transactions and for playoffs.
        If Not (glSeasonOptions.RealTrans) And Not (glMiscDB.Playoff) Then
            g1.Children.Add(GetOptionsCheckbox(g1, "25 Man Rosters", "Roster25", 1, True, False))
            s1 = GetOptionsStackPanel(g1)
            AddStkTB(s1, "Opening Day Limit", 0, "$--", "")
            s1.Children.Add(GetOptionsTextBox(s1, "RL0", 1, 50, False, 0, ""))
            s1 = GetOptionsStackPanel(g1)
            AddStkTB(s1, "M", 0, "$--", "")
            s1.Children.Add(GetOptionsTextBox(s1, "RLM1", 1, 50, False, 0, ""))
            AddStkTB(s1, "D", 0, "$--", "")
            s1.Children.Add(GetOptionsTextBox(s1, "RLD1", 1, 50, False, 0, ""))
            AddStkTB(s1, "Limit", 0, "$--", "")
            s1.Children.Add(GetOptionsTextBox(s1, "RL1", 1, 50, False, 0, ""))

            s1 = GetOptionsStackPanel(g1)
            AddStkTB(s1, "M", 0, "$--", "")
            s1.Children.Add(GetOptionsTextBox(s1, "RLM2", 1, 50, False, 0, ""))
            AddStkTB(s1, "D", 0, "$--", "")
            s1.Children.Add(GetOptionsTextBox(s1, "RLD2", 1, 50, False, 0, ""))
            AddStkTB(s1, "Limit", 0, "$--", "")
            s1.Children.Add(GetOptionsTextBox(s1, "RL2", 1, 50, False, 0, ""))

            s1 = GetOptionsStackPanel(g1)
            AddStkTB(s1, "Pitcher # On Roster", 0, "$--", "")
            s1.Children.Add(GetOptionsTextBox(s1, "Roster25P", 1, 50, False, 0, ""))
        End If

        ' Caption follows the mode and playoff flag; ActualReset_Click picks the same wording for
        ' its progress title.
        If glData.OptionNo = 1 Then
            AddStkTB(glSeasonW.stk_options2, "Click on button below to complete creation process when you have finished setting the options.", 0, "CB$---I", "")
            If glMiscDB.Playoff Then
                glSeasonW.stk_options2.Children.Add(AddButton("Create Post Season", "", 24, 0, 0, True, False, False, True, 1, False, 0, 1, False, False, False))
            Else
                glSeasonW.stk_options2.Children.Add(AddButton("Create Season", "", 24, 0, 0, True, False, False, True, 1, False, 0, 1, False, False, False))
            End If
        Else
            glSeasonW.stk_options2.Children.Add(AddButton("Reset Season", "", 24, 0, 0, True, False, False, True, 1, False, 0, 1, False, False, False))
        End If

        ' Notice about a pending Schedule_Generated.txt; bImportSchedule tells whether it came
        ' from an imported format or from the generator.
        If File.Exists(glUserPath & "\Seasons\" & glYear & "\Schedule_Generated.txt") Then
            If bImportSchedule = True Then
                AddStkTB(glSeasonW.stk_options2, "Schedule will be imported on Reset.", 0, "CB$--", "")
            Else
                AddStkTB(glSeasonW.stk_options2, "Schedule will be generated on Reset.", 0, "CB$--", "")
            End If
        End If

    End Sub

    ''' <summary>
    ''' True when either card collection has an entry beyond index 0; otherwise the team-specific
    ''' cards option is not offered.
    ''' </summary>
    Public Function fTeamSpecific() As Boolean
        'Check if team specific cards are detected
        fTeamSpecific = False
        If glBatCardsDB.Count - 1 > 0 Then
            'Team specific batter cards detected
            fTeamSpecific = True
        End If
        If glPitchCardsDB.Count - 1 > 0 Then
            'Team specific pitcher cards detected
            fTeamSpecific = True
        End If
    End Function

    ''' <summary>
    ''' Runs the create or reset once the user confirms. It clears the panels and shows a progress
    ''' title with a text block kept in glData.InputTB. Then it either finalises a new season or
    ''' post season, or resets the existing one.
    ''' </summary>
    Public Sub ActualReset_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        glSeasonW.stk_options1.Children.Clear()
        glSeasonW.stk_options2.Children.Clear()
        glSeasonW.stk_options3.Children.Clear()

        ' With Generate off, any later SetUpSchedule deletes a leftover Schedule_Generated.txt;
        ' Finished is zeroed for the new season state.
        glSeasonOptions.Generate = False
        glSeasonOptions.Finished = 0
        ' Same rule ChangeSchedule applies: an as-scheduled schedule turns real lineups off.
        If glSeasonOptions.AsScheduled Then glSeasonOptions.RealLU = False

        Dim t1 As String = "Resetting Season"
        If glData.OptionNo = 1 Then
            If glMiscDB.Playoff Then
                t1 = "Creating Post Season"
            Else
                t1 = "Creating Season"
            End If
        End If

        Dim G As Grid = CType(AddGridStructureOption(t1, glSeasonW.stk_options2, glSeasonW, 0, False, False), Grid)
        ' Row 1 of the new grid holds the progress text; its height is a thirtieth of the window
        ' width.
        AddGridRow(G, CInt(glSeasonW.ActualWidth / 30))
        glData.InputTB = New TextBlock
        With glData.InputTB
            .FontSize = GetFontSize(12, False)
            .Foreground = Brushes.Black
            .TextAlignment = TextAlignment.Center
            .VerticalAlignment = VerticalAlignment.Center
            .HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(glData.InputTB, 1)
        End With
        G.Children.Add(glData.InputTB)

        If glData.OptionNo = 1 Then

            ' OptionNo goes back to 0 before finalising, so from here on the panel code treats the
            ' season as existing (reset mode).
            glData.OptionNo = 0
            If glMiscDB.Playoff Then
                FinalisePlayoff()
            Else
                FinaliseSeason()
            End If
            glUserOptions.LastSeason = glYear
            SetMainSeasons(False)
            glSeasonW.g_Exhibition.Children.Clear()
            glSeasonW.dp_Options.Visibility = Visibility.Collapsed

            ShowMainScreen_Ex(False)
        Else
            glData.OnReset = False

            ' schedule.re4 is replaced only when the as-played/as-scheduled choice differs from
            ' the snapshot taken at first display.
            If Not (mOldAP = glSeasonOptions.AsPlayed) Or Not (mOldAS = glSeasonOptions.AsScheduled) Then
                ChangeSchedule()
            End If

            ResetSeason(False)
            SetFixtures()
            ShowMainMenu(1)
        End If
        glSeasonW.stk_options1.Children.Clear()
        glSeasonW.stk_options2.Children.Clear()
        glSeasonW.stk_options3.Children.Clear()

    End Sub
    ''' <summary>
    ''' Copies the selected schedule variant over schedule.re4 and reloads it into glScheduleDB. For
    ''' four specific season years it then rewrites GamePark values to park records found by name
    ''' and year, and writes the schedule back.
    ''' </summary>
    Public Sub ChangeSchedule()
        'Select schedule to use.

        If glSeasonOptions.AsPlayed Then
            ' If both flags were set, the as-scheduled copy runs second and wins; Reset_Click
            ' keeps them exclusive.
            If File.Exists(glUserPath & "Seasons\" & glYear & "\schedule_AP.re4") Then
                KillFile(glUserPath & "Seasons\" & glYear & "\schedule.re4")
                FileCopy(glUserPath & "Seasons\" & glYear & "\schedule_AP.re4", glUserPath & "Seasons\" & glYear & "\schedule.re4")
            End If
        End If

        If glSeasonOptions.AsScheduled Then
            glSeasonOptions.RealLU = False
            If File.Exists(glUserPath & "Seasons\" & glYear & "\schedule_AS.re4") Then
                Kill(glUserPath & "Seasons\" & glYear & "\schedule.re4")
                FileCopy(glUserPath & "Seasons\" & glYear & "\schedule_AS.re4", glUserPath & "Seasons\" & glYear & "\schedule.re4")
            End If
        End If

        ' Loads the file just copied into glScheduleDB; the calls with False in the year blocks
        ' write the remapped data back.
        LSBinary(glScheduleDB, glUserPath & "Seasons\" & glYear & "\Schedule.re4", True)

        ' For this year every game that has a park gets one of two park records: entries up to
        ' index 720 get the first, and later entries the second. If a lookup finds nothing, 0 is
        ' written, which the GamePark > 0 test treats like no park.
        If glYear = "2021" Then
            Dim iSeason1 As Integer = 0
            Dim x As Integer
            For x = 1 To glParkDB.Count - 1
                If glParkDB(x).PName(0) = "TD Ballpark" Then
                    If glParkDB(x).Year = 2021 Then
                        iSeason1 = x
                        Exit For
                    End If
                End If
            Next x

            Dim iSeason2 As Integer = 0
            For x = 1 To glParkDB.Count - 1
                If glParkDB(x).PName(0) = "Sahlen Field" Then
                    If glParkDB(x).Year = 2021 Then
                        iSeason2 = x
                        Exit For
                    End If
                End If
            Next x

            For x = 1 To glScheduleDB.Count - 1
                If glScheduleDB(x).GamePark > 0 Then
                    If x > 720 Then
                        glScheduleDB(x).GamePark = iSeason2
                    Else
                        glScheduleDB(x).GamePark = iSeason1
                    End If
                End If
            Next x
            LSBinary(glScheduleDB, glUserPath & "Seasons\" & glYear & "\Schedule.re4", False)
        End If

        'Re-map Braves Field games
        If glYear = "1930" Then
            Dim iSeason1 As Integer = 0
            Dim x As Integer
            For x = 1 To glParkDB.Count - 1
                If glParkDB(x).PName(0) = "Braves Field" Then
                    If glParkDB(x).Year = 1930 Then
                        ' Several records can share this name and year; the Col6L(5) = 8 test
                        ' picks one of them.
                        If glParkDB(x).Col6L(5) = 8 Then
                            iSeason1 = x
                            Exit For
                        End If
                    End If
                End If
            Next x

            ' Like the other years, this block writes the schedule back.
            For x = 1 To glScheduleDB.Count - 1
                If glScheduleDB(x).GamePark > 0 Then
                    glScheduleDB(x).GamePark = iSeason1
                End If
            Next x
            LSBinary(glScheduleDB, glUserPath & "Seasons\" & glYear & "\Schedule.re4", False)
        End If

        'Re-map Busch Stadium (I) games
        If glYear = "1966" Then
            Dim iSeason1 As Integer = 0
            Dim x As Integer
            For x = 1 To glParkDB.Count - 1
                If glParkDB(x).PName(0) = "Busch Stadium (I)" Then
                    If glParkDB(x).Year = 1966 Then
                        iSeason1 = x
                        Exit For
                    End If
                End If
            Next x

            For x = 1 To glScheduleDB.Count - 1
                ' Only games where Team(1) is 20 are moved, and only those in April or on days
                ' 1–11 of a month up to May. So 5 May is remapped, 15 May and 20 March are not;
                ' other games keep their park.
                If glScheduleDB(x).Team(1) = 20 Then
                    If glScheduleDB(x).Month <= 5 Then
                        If glScheduleDB(x).Day < 12 Or glScheduleDB(x).Month = 4 Then
                            glScheduleDB(x).GamePark = iSeason1
                        End If
                    End If
                End If
            Next x
            LSBinary(glScheduleDB, glUserPath & "Seasons\" & glYear & "\Schedule.re4", False)
        End If

        'Re-map League Park (1944) games
        If glYear = "1944" Then
            Dim iSeason1 As Integer = 0
            Dim x As Integer
            For x = 1 To glParkDB.Count - 1
                If glParkDB(x).PName(0) = "League Park" Then
                    If glParkDB(x).Year = 1944 Then
                        iSeason1 = x
                        Exit For
                    End If
                End If
            Next x

            For x = 1 To glScheduleDB.Count - 1
                If glScheduleDB(x).GamePark > 0 Then
                    glScheduleDB(x).GamePark = iSeason1
                End If
            Next x
            LSBinary(glScheduleDB, glUserPath & "Seasons\" & glYear & "\Schedule.re4", False)
        End If
    End Sub

    ''' <summary>
    ''' Stores the radio button's Tag, 1–4, as the multi-team rule.
    ''' </summary>
    Public Sub multiteam_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim o As Object = CType(e.Source, FrameworkElement).Tag
        glSeasonOptions.Trades = CInt(Val(o))
    End Sub
    Public Sub DH_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim o As Object = CType(e.Source, FrameworkElement).Tag
        glSeasonOptions.DH = CInt(Val(o))
    End Sub
    ''' <summary>
    ''' Flips the conference's DH between 0 and 1 using the Tag as conference index; this relies on
    ''' DH holding 0 or 1.
    ''' </summary>
    Public Sub DHC_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim o As Object = CType(e.Source, FrameworkElement).Tag

        glConfDB(CInt(Val(o))).DH = 1 - glConfDB(CInt(Val(o))).DH

    End Sub
    ''' <summary>
    ''' Builds the schedule generator panel. It first resets the generator arrays; with Generate off
    ''' it deletes any pending generated schedule and stops after the check box. Otherwise it counts
    ''' teams per division and offers saved formats that pass fScheduleOK. It then lays out one
    ''' triangular grid of game boxes per conference, plus an interleague grid.
    ''' </summary>
    Public Sub SetUpSchedule()
        Dim xTrack As Integer
        Dim iRow As Integer = 0
        xTrack += 1

        ' Resizing discards values from an earlier display, so counts and totals start from zero.
        ReDim mSchedTeams(8, 1)
        ReDim mSchedGames(16, 3)

        ReDim mCapt(7)

        glSeasonW.stk_options3.Children.Clear()

        Dim sStatus As String
        Dim G1 As New Grid
        G1 = CType(AddGridStructureOption("Schedule Generator", glSeasonW.stk_options3, glSeasonW, 0, False, False), Grid)
        If glData.OptionNo = 0 Then
            G1.Children.Add(GetOptionsCheckbox(G1, "Generate / Import Schedule", "Generate", 1, True, False))
        End If

        xTrack += 1
        If glSeasonOptions.Generate = False Then
            ' Turning Generate off discards a schedule generated or imported earlier, so reset
            ' falls back to the normal schedule.
            KillFile(glUserPath & "\Seasons\" & glYear & "\Schedule_Generated.txt")
            Exit Sub
        End If


        xTrack += 1
        ' iDiv ends as one before the first division with Conf 2, i.e. the last first-conference
        ' division; with no second conference it stays the last index. Example: divisions 1–3 in
        ' Conf 1 and 4–6 in Conf 2 give iDiv 3.
        Dim iDiv As Integer = glDivDB.Count - 1
        Dim x As Integer
        For x = 1 To glDivDB.Count - 1
            If glDivDB(x).Conf = 2 Then
                iDiv = x - 1
                Exit For
            End If
        Next x

        xTrack += 1
        ' First-conference teams are counted in slot Div directly, which needs those divisions
        ' numbered 1–4; second-conference teams go to slot 4 + Div - iDiv, so with iDiv 3 division
        ' 5 lands in slot 6.
        For x = 1 To glTeamsDB.Count - 1
            If glDivDB(glTeamsDB(x).Div).Conf = 1 Then
                mSchedTeams(glTeamsDB(x).Div, 0) += 1
            Else
                mSchedTeams(4 + (glTeamsDB(x).Div - iDiv), 0) += 1
            End If
        Next x

        xTrack += 1
        ' Running offsets: counts 5, 5, 5 in slots 1–3 give column 1 values 0, 5, 10, so position
        ' 3 in slot 2 becomes team 8.
        For x = 2 To 8
            mSchedTeams(x, 1) = mSchedTeams(x - 1, 1) + mSchedTeams(x - 1, 0)
        Next x
        xTrack += 1

        G1.RowDefinitions.Add(New RowDefinition)
        ReDim mGames(35)

        Dim SP1 As New StackPanel
        SP1.Orientation = Orientation.Vertical
        SP1.HorizontalAlignment = HorizontalAlignment.Center
        SP1.VerticalAlignment = VerticalAlignment.Stretch
        Grid.SetRow(SP1, G1.RowDefinitions.Count - 1)
        xTrack += 1

        G1.Children.Add(SP1)

        Dim Dtb As New DirectoryInfo(glUserPath & "Season_C")
        Dim arFI() As FileInfo = Dtb.GetFiles()
        Dim FI As FileInfo
        ReDim mSchedules(0)
        mScheduleSel = 0
        xTrack += 1
        For Each FI In arFI
            sStatus = FI.Name

            Try
                ' Files are taken as Schedule_<name>.txt: the nine leading characters and the
                ' four-character extension are cut off. Names too short, and files that fail or
                ' throw in fScheduleOK, are skipped because the Catch swallows the error.
                Dim sName As String = Right(FI.Name, Len(FI.Name) - 9)
                sName = Left(sName, Len(sName) - 4)
                If fScheduleOK(sName) Then
                    ReDim Preserve mSchedules(UBound(mSchedules) + 1)
                    mSchedules(UBound(mSchedules)) = sName
                End If
            Catch
            End Try
        Next
        xTrack += 1
        ' The picker and Import button appear only if a format qualified; setting SelectedIndex
        ' raises cmb_CSchedule, so mScheduleSel becomes 1.
        If UBound(mSchedules) > 0 Then
            Dim CC0 As ComboBox = GetNewComboBox()
            CC0.Width = glSeasonW.ActualWidth / 6
            CC0.HorizontalAlignment = HorizontalAlignment.Center
            AddHandler CC0.SelectionChanged, AddressOf cmb_CSchedule
            SP1.Children.Add(CC0)

            CC0.Items.Clear()
            For x = 1 To UBound(mSchedules)
                Dim cbi As New ComboBoxItem
                cbi.Foreground = Brushes.Black
                cbi.Content = Trim(mSchedules(x))
                CC0.Items.Add(cbi)
            Next x

            CC0.SelectedIndex = 0

            SP1.Children.Add(AddExButton("Import", "SeasonScheduleImport", 4, 0, 0, True, CInt(glSeasonW.ActualWidth / 20)))
        End If

        xTrack += 1
        iRow = 0
        For M = 1 To glConfDB.Count - 1


            Dim G2 As New Grid
            SP1.Children.Add(G2)
            Dim iG0 As Integer = 0
            With G2
                Dim iG As Integer = 0
                Dim G3 As Integer = 0
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .RowDefinitions.Add(New RowDefinition)
                ' A header row and column plus four more of each: columns 1–4 hold the division
                ' boxes and column 5 the total.
                For G4 = 1 To 4
                    .RowDefinitions.Add(New RowDefinition)
                    .ColumnDefinitions.Add(New ColumnDefinition)
                Next G4
                For G3 = 0 To G2.ColumnDefinitions.Count - 1
                    G2.ColumnDefinitions(G3).Width = New GridLength(glSeasonW.ActualWidth / 30)
                Next G3

                ' iG0 counts the divisions in conference M. Boxes for division iG span columns iG
                ' to iG0, giving an upper triangle whose diagonal is games inside one division.
                For G3 = 1 To glDivDB.Count - 1
                    If glDivDB(G3).Conf = M Then
                        iG0 += 1
                    End If
                Next G3

                For G3 = 1 To glDivDB.Count - 1
                    If glDivDB(G3).Conf = M Then 'Division within selected conference
                        iG += 1
                        AddGridTB(G2, glDivDB(G3).sName, Brushes.Black, iG, 0, "CB", 12, 1, 1, "", "")
                        AddGridTB(G2, glDivDB(G3).sName, Brushes.Black, 0, iG, "CB", 12, 1, 1, "", "")
                        For G4 = iG To iG0
                            Dim TB As New TextBox
                            TB.Margin = New Thickness(3)
                            TB.Width = glSeasonW.ActualWidth / 50
                            TB.TextAlignment = TextAlignment.Center
                            TB.FontSize = GetFontSize(11, False)
                            TB.FontWeight = FontWeights.Bold
                            Grid.SetRow(TB, iG)
                            Grid.SetColumn(TB, G4)
                            ' Tag index: the digits of "0479" give the first index for rows 1–4
                            ' (0, 4, 7, 9), each conference adds 10, and the column step adds G4 -
                            ' iG. Example: conference 1, row 2, column 3 gives 4 + 0 + 1 = 5,
                            ' which RecalculateGames reads as division 2 against division 3.
                            Dim t As Integer = CInt(Val(Mid("0479", iG, 1)) + (M - 1) * 10 + G4 - iG)
                            iRow = t
                            TB.Tag = Format(t, "")
                            TB.Text = "0"
                            AddHandler TB.TextChanged, AddressOf ScheduleChanged
                            G2.Children.Add(TB)
                        Next G4

                        Dim TB2 As New TextBlock
                        TB2.Margin = New Thickness(3)
                        TB2.Width = glSeasonW.ActualWidth / 50
                        TB2.TextAlignment = TextAlignment.Center
                        TB2.FontSize = GetFontSize(11, False)
                        TB2.Foreground = Brushes.Black
                        TB2.FontWeight = FontWeights.Bold
                        Grid.SetColumn(TB2, 5)
                        Grid.SetRow(TB2, iG)
                        ' Total label g<n> for division iG of conference M, with n = (M-1)*4 + iG
                        ' - 1 matching t(n) in RecalculateGames; mCapt marks it so FindName will
                        ' find it.
                        TB2.Name = "g" & Format((M - 1) * 4 + iG - 1, "")
                        mCapt((M - 1) * 4 + iG - 1) = True
                        RegisterName(TB2.Name, TB2)
                        TB2.Text = "0"
                        G2.Children.Add(TB2)
                    End If

                Next G3
            End With
        Next M

        xTrack += 1
        ' Interleague grid only with two or more conferences: rows are first-conference divisions
        ' and columns second-conference ones.
        If glConfDB.Count - 1 > 1 Then
            Dim G2 As New Grid
            SP1.Children.Add(G2)
            Dim iG0 As Integer = 0
            With G2
                Dim G3 As Integer = 0
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .RowDefinitions.Add(New RowDefinition)
                For G4 = 1 To 4
                    .RowDefinitions.Add(New RowDefinition)
                    .ColumnDefinitions.Add(New ColumnDefinition)
                Next G4
                For G3 = 0 To G2.ColumnDefinitions.Count - 1
                    G2.ColumnDefinitions(G3).Width = New GridLength(glSeasonW.ActualWidth / 30)
                Next G3

                Dim iA As Integer = 0
                Dim [iN] As Integer = 0

                iA = 0
                For G3 = 1 To glDivDB.Count - 1
                    If glDivDB(G3).Conf = 1 Then
                        iA += 1
                        AddGridTB(G2, glDivDB(G3).sName, Brushes.Black, iA, 0, "CB", 12, 1, 1, "", "")
                    End If
                Next G3
                For G3 = 1 To glDivDB.Count - 1
                    If glDivDB(G3).Conf = 2 Then
                        [iN] += 1
                        AddGridTB(G2, glDivDB(G3).sName, Brushes.Black, 0, [iN], "CB", 12, 1, 1, "", "")
                    End If
                Next G3

                iA = 0
                For G3 = 1 To glDivDB.Count - 1
                    If glDivDB(G3).Conf = 1 Then
                        iA += 1
                        [iN] = 0
                        For G4 = 1 To glDivDB.Count - 1
                            If glDivDB(G4).Conf = 2 Then
                                [iN] += 1
                                Dim TB As New TextBox
                                TB.Margin = New Thickness(3)
                                TB.Width = glSeasonW.ActualWidth / 50
                                TB.TextAlignment = TextAlignment.Center
                                TB.FontSize = GetFontSize(11, False)
                                TB.FontWeight = FontWeights.Bold
                                Grid.SetRow(TB, iA)
                                Grid.SetColumn(TB, [iN])
                                ' Tag 20 + (iA-1)*4 + iN - 1. Example: first-conference division 2
                                ' against second-conference division 3 gives 26, which
                                ' RecalculateGames stores in mSchedGames(7, 3).
                                Dim t As Integer = 20 + (iA - 1) * 4 + [iN] - 1
                                iRow = t
                                TB.Tag = Format(t, "")
                                TB.Text = "0"
                                AddHandler TB.TextChanged, AddressOf ScheduleChanged
                                G2.Children.Add(TB)
                            End If
                        Next G4
                    End If

                Next G3

            End With
        End If

        xTrack += 1
        Dim TBI As New TextBox
        TBI.Margin = New Thickness(3)
        TBI.Width = glSeasonW.ActualWidth / 5
        TBI.TextAlignment = TextAlignment.Center
        TBI.FontSize = GetFontSize(11, False)
        TBI.FontWeight = FontWeights.Bold
        TBI.HorizontalAlignment = HorizontalAlignment.Stretch
        TBI.Text = ""
        mFileN = ""
        AddHandler TBI.TextChanged, AddressOf ScheduleNameChanged
        SP1.Children.Add(TBI)
        AddStkTB(SP1, "If you enter a name above then the format will be saved and available for import later.", 0, "CI$---", "")

        ' The Generate button starts dimmed; RecalculateGames raises its opacity to 1 once every
        ' filled division's total is between 1 and 200.
        SP1.Children.Add(AddExButton("Generate", "SeasonScheduleGenerate", 4, 0, 0, True, 0))
        glSeasonW.FindName("SeasonScheduleGenerate").width = glSeasonW.ActualWidth / 20
        glSeasonW.FindName("SeasonScheduleGenerate").opacity = 0.2

    End Sub

    ''' <summary>
    ''' SelectedIndex is 0-based while mSchedules starts at 1, hence the +1; sender is used
    ''' late-bound.
    ''' </summary>
    Private Sub cmb_CSchedule(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)

        mScheduleSel = sender.selectedindex + 1

    End Sub

    ''' <summary>
    ''' Reads the two data files, expands the box settings into mBaseSchedule, merges them into
    ''' mMainSchedule and writes the result. It relies on mSchedTeams and mSchedGames as left by
    ''' SetUpSchedule and RecalculateGames.
    ''' </summary>
    Public Sub GenerateSchedule()

        Dim F1 As New FileStream(glPath & "Data\Series.txt", FileMode.Open, FileAccess.Read)

        ReDim mSeries(54)
        ' ReDim gives zeroed arrays; later passes rely on unused entries keeping sequence number
        ' 0.
        ReDim mBaseSchedule(2000, 4, 16, 3)
        ReDim mSchedule(220, 3)
        ReDim mMainSchedule(5, 0)
        bImportSchedule = False
        mScheduleNo = 0
        mThisSchedule = 0

        Dim R1 As New StreamReader(F1)
        Dim x As Integer
        For x = 1 To 54
            ' Val then CStr turns blank or non-numeric lines into "0" and keeps only the leading
            ' number of each line.
            mSeries(x) = CStr(Val(R1.ReadLine))
        Next x
        R1.Close()


        F1 = New FileStream(glPath & "Data\Schedule.txt", FileMode.Open, FileAccess.Read)
        R1 = New StreamReader(F1)
        Dim y As Integer
        ' Exactly 220 lines of four comma-separated numbers are read.
        For x = 1 To 220
            Dim sa As String() = Split(R1.ReadLine, ",")
            For y = 0 To 3
                mSchedule(x, y) = CInt(Val(sa(y)))
            Next y
        Next x
        R1.Close()
        R1 = Nothing
        F1.Close()
        F1 = Nothing

        ' Order matters: CreateSchedule fills mBaseSchedule, ExportSchedule appends to
        ' mMainSchedule from mScheduleNo, and BuildSchedule sorts and numbers those rows.
        CreateSchedule()
        mScheduleNo = 0
        ExportSchedule()
        BuildSchedule()

    End Sub

    ''' <summary>
    ''' Expands games inside each division into mBaseSchedule slots 1–4, then calls SetDiv and
    ''' SetInter for the cross-division and interleague games. Each division's series string is
    ''' split into digits, the series lengths. For each series, round and game, every Schedule.txt
    ''' row for the division's team count is copied, with team positions shifted by the division
    ''' offset.
    ''' </summary>
    Public Sub CreateSchedule()

        Dim z As Integer
        Dim xSeries As Integer
        Dim ParentTeam As Integer
        Dim x As Integer
        Dim ThisSeries As Integer
        Dim y As Integer
        Dim G As Integer
        Dim A As Integer
        Dim w(14) As Integer
        Dim ThisTeam As Integer
        Dim ThisTeamL As Integer
        Dim ThisT As Integer
        Dim z1 As Integer
        Dim z2 As Integer
        Dim x1 As Integer
        Dim ThisGame As Integer
        Dim HomeAway As Integer

        ' x 1–4 are first-conference divisions (column 1) and 5–8 second-conference ones (column
        ' 2); HomeAway is reused as the slot 1–4 inside the conference.
        For x = 1 To 8
            ThisGame = -1
            If x = 6 Then x = x
            HomeAway = x
            If x > 4 Then HomeAway = x - 4
            ThisTeam = 0
            ParentTeam = mSchedTeams(x, 0)
            A = mSchedTeams(x, 1)
            If x <= 4 Then
                ThisSeries = mSchedGames(x, 1)
                ThisTeamL = 1
            Else
                ThisSeries = mSchedGames(x - 4, 2)
                ThisTeamL = 2
            End If
            If ThisSeries > 0 Then
                G = Len(Trim(mSeries(ThisSeries)))
                For y = 1 To G
                    w(y) = CInt(Val(Mid(mSeries(ThisSeries), y, 1)))
                Next y
                z1 = 220
                ' xSeries takes the round number of the last row for this team count and is used
                ' as the number of rounds.
                For z = 1 To z1
                    If mSchedule(z, 3) = ParentTeam Then
                        xSeries = mSchedule(z, 0)
                    End If
                Next z

                ThisT = 0
                For x1 = 1 To G
                    ThisGame = -1
                    For y = 1 To xSeries
                        ' ThisT numbers each (series, round) pair in order and becomes the
                        ' sequence number ExportSchedule groups by; ThisTeam just counts entries.
                        ThisT += 1
                        ThisGame = -1
                        For z = 1 To w(x1)
                            ThisGame += 1

                            For z2 = 1 To z1
                                If mSchedule(z2, 0) = y Then
                                    If mSchedule(z2, 3) = ParentTeam Then
                                        ThisTeam += 1
                                        mBaseSchedule(ThisTeam, 0, HomeAway, ThisTeamL) = ThisT
                                        mBaseSchedule(ThisTeam, 1, HomeAway, ThisTeamL) = ThisGame
                                        ' Even-numbered series swap the two team fields, so
                                        ' opponents alternate sides. Example with offset 5:
                                        ' positions 1 and 2 give teams 6, 7 in series 1 and 7, 6
                                        ' in series 2.
                                        If x1 Mod 2 = 0 Then
                                            mBaseSchedule(ThisTeam, 2, HomeAway, ThisTeamL) = mSchedule(z2, 2) + A
                                            mBaseSchedule(ThisTeam, 3, HomeAway, ThisTeamL) = mSchedule(z2, 1) + A
                                        Else
                                            mBaseSchedule(ThisTeam, 2, HomeAway, ThisTeamL) = mSchedule(z2, 1) + A
                                            mBaseSchedule(ThisTeam, 3, HomeAway, ThisTeamL) = mSchedule(z2, 2) + A
                                        End If
                                    End If
                                End If
                            Next z2
                        Next z

                    Next y



                Next x1
            End If
        Next x
        ' Pair games are generated when either conference asked for them; SetDiv then reads both
        ' columns.
        If mSchedGames(5, 1) > 0 Or mSchedGames(5, 2) > 0 Then SetDiv(1, 2, 5)
        If mSchedGames(6, 1) > 0 Or mSchedGames(6, 2) > 0 Then SetDiv(1, 3, 6)
        If mSchedGames(7, 1) > 0 Or mSchedGames(7, 2) > 0 Then SetDiv(1, 4, 7)
        If mSchedGames(8, 1) > 0 Or mSchedGames(8, 2) > 0 Then SetDiv(2, 3, 8)
        If mSchedGames(9, 1) > 0 Or mSchedGames(9, 2) > 0 Then SetDiv(2, 4, 9)
        If mSchedGames(10, 1) > 0 Or mSchedGames(10, 2) > 0 Then SetDiv(3, 4, 10)
        SetInter()

    End Sub

    ''' <summary>
    ''' Generates games between two divisions of one conference into slot 5–10, holding the smaller
    ''' division fixed against the larger. At rotation step z, team ThisT of the smaller meets team
    ''' ((z + ThisT - 2) mod larger size) + 1 of the larger, so each pair meets once per full run of
    ''' z. Each step of z in each series becomes one sequence number.
    ''' </summary>
    Public Sub SetDiv(ByVal sD1 As Integer, ByVal sD2 As Integer, ByVal sGames As Integer)

        Dim z As Integer
        Dim x As Integer
        Dim y As Integer
        Dim z1 As Integer
        Dim x1 As Integer
        Dim ThisGame As Integer
        Dim Divt(1) As Integer
        Dim Divl(1) As Integer
        Dim HomeAway As Integer
        Dim ThisT As Integer
        Dim xSeries As Integer
        Dim ThisSeries As Integer
        Dim ThisT1 As Integer
        Dim GameField As Integer
        Dim xGames As Integer
        Dim ThisTeam As Integer

        Dim w() As Integer
        ReDim w(40)
        Dim w1 As Integer

        ThisGame = -1
        x = 0

        w1 = 0
        ' Slot numbers follow the mSchedGames rows. w1 sets which series parity gives the smaller
        ' division the first team field, alternating between neighbouring pairs.
        If sD1 = 1 And sD2 = 2 Then HomeAway = 5 : w1 = 0
        If sD1 = 1 And sD2 = 3 Then HomeAway = 6 : w1 = 1
        If sD1 = 1 And sD2 = 4 Then HomeAway = 7 : w1 = 0
        If sD1 = 2 And sD2 = 3 Then HomeAway = 8 : w1 = 1
        If sD1 = 2 And sD2 = 4 Then HomeAway = 9 : w1 = 0
        If sD1 = 3 And sD2 = 4 Then HomeAway = 10 : w1 = 1
        For y = 1 To glConfDB.Count - 1
            ThisTeam = 0
            ThisGame = -1
            ' Each conference has its own series choice and division sizes; the second conference
            ' uses slots sD + 4.
            ThisSeries = mSchedGames(sGames, y)
            If y = 2 Then
                Divl(0) = mSchedTeams(sD1 + 4, 1)
                Divl(1) = mSchedTeams(sD2 + 4, 1)

                Divt(0) = mSchedTeams(sD1 + 4, 0)
                Divt(1) = mSchedTeams(sD2 + 4, 0)
            Else
                Divl(0) = mSchedTeams(sD1, 1)
                Divl(1) = mSchedTeams(sD2, 1)
                Divt(0) = mSchedTeams(sD1, 0)
                Divt(1) = mSchedTeams(sD2, 0)
            End If

            ' The smaller division goes on the outside of the rotation.
            If Divt(0) > Divt(1) Then
                xGames = Divt(0)
                Divt(0) = Divt(1)
                Divt(1) = xGames

                xGames = Divl(0)
                Divl(0) = Divl(1)
                Divl(1) = xGames
            End If

            ' A value of 0 selects mSeries(0), which is never filled, so that conference adds no
            ' games.
            xGames = Len(Trim(mSeries(ThisSeries)))

            For x1 = 1 To xGames
                w(x1) = CInt(Val(Mid(mSeries(ThisSeries), x1, 1)))
            Next x1

            ThisTeam = 0
            For x1 = 1 To xGames
                ThisGame = -1
                For z = 1 To Divt(1)
                    ThisTeam += 1
                    ThisGame = -1
                    For A = 1 To w(x1)
                        ThisGame += 1
                        For ThisT = 1 To Divt(0)
                            ThisT1 = ThisT + Divl(0)
                            ' Wrap-around example: smaller size 4, larger 5, z = 3 and ThisT = 4
                            ' give 6, wrapped to 1, then shifted by the larger division's offset.
                            GameField = z + ThisT - 1
                            If GameField > Divt(1) Then GameField -= Divt(1)
                            GameField = GameField + Divl(1)

                            ' x carries on between conferences, so the second conference's entries
                            ' follow the first's in the same slot; ExportSchedule scans all 2000
                            ' entries either way.
                            x += 1
                            mBaseSchedule(x, 0, HomeAway, y) = ThisTeam
                            mBaseSchedule(x, 1, HomeAway, y) = ThisGame
                            If x1 Mod 2 = w1 Then
                                mBaseSchedule(x, 2, HomeAway, y) = ThisT1
                                mBaseSchedule(x, 3, HomeAway, y) = GameField
                            Else
                                mBaseSchedule(x, 2, HomeAway, y) = GameField
                                mBaseSchedule(x, 3, HomeAway, y) = ThisT1
                            End If


                        Next ThisT
                    Next A
                Next z
            Next x1
        Next y
    End Sub

    ''' <summary>
    ''' Interleague counterpart of SetDiv for the 16 pairings. Slot x pairs first-conference
    ''' division (x-1)\4 + 1 with second-conference division ((x-1) mod 4) + 1, and entries go to
    ''' conference column 3.
    ''' </summary>
    Public Sub SetInter()

        Dim z As Integer
        Dim x As Integer
        Dim y As Integer
        Dim z1 As Integer
        Dim x1 As Integer
        Dim ThisGame As Integer
        Dim Divt(1) As Integer
        Dim Divl(1) As Integer

        Dim ThisT As Integer
        Dim ThisSeries As Integer
        Dim ThisT1 As Integer
        Dim GameField As Integer
        Dim xGames As Integer


        Dim w() As Integer
        ReDim w(40)
        Dim w1 As Integer

        ThisGame = -1
        y = 0

        For x = 1 To 16
            ' x Mod 1 is 0 for every x, so the smaller division takes the first team field in
            ' even-numbered series.
            Dim HomeAway As Integer = x Mod 1
            Dim ThisTeam As Integer = 0
            ThisGame = -1
            ThisSeries = mSchedGames(x, 3)
            Select Case x
                Case 1, 2, 3, 4
                    Divt(0) = mSchedTeams(1, 0)
                    Divl(0) = mSchedTeams(1, 1)
                Case 5, 6, 7, 8
                    Divt(0) = mSchedTeams(2, 0)
                    Divl(0) = mSchedTeams(2, 1)
                Case 9, 10, 11, 12
                    Divt(0) = mSchedTeams(3, 0)
                    Divl(0) = mSchedTeams(3, 1)
                Case 13, 14, 15, 16
                    Divt(0) = mSchedTeams(4, 0)
                    Divl(0) = mSchedTeams(4, 1)
            End Select
            Select Case x
                Case 1, 5, 9, 13
                    Divt(1) = mSchedTeams(5, 0)
                    Divl(1) = mSchedTeams(5, 1)
                Case 2, 6, 10, 14
                    Divt(1) = mSchedTeams(6, 0)
                    Divl(1) = mSchedTeams(6, 1)
                Case 3, 7, 11, 15
                    Divt(1) = mSchedTeams(7, 0)
                    Divl(1) = mSchedTeams(7, 1)
                Case 4, 8, 12, 16
                    Divt(1) = mSchedTeams(8, 0)
                    Divl(1) = mSchedTeams(8, 1)
            End Select

            If Divt(0) > Divt(1) Then
                xGames = Divt(0)
                Divt(0) = Divt(1)
                Divt(1) = xGames

                xGames = Divl(0)
                Divl(0) = Divl(1)
                Divl(1) = xGames
            End If

            xGames = Len(Trim(mSeries(ThisSeries)))

            For x1 = 1 To xGames
                w(x1) = CInt(Val(Mid(mSeries(ThisSeries), x1, 1)))
            Next x1

            ThisTeam = 0
            For x1 = 1 To xGames
                ThisGame = -1
                For z = 1 To Divt(1)
                    ThisTeam += 1
                    ThisGame = -1
                    For A = 1 To w(x1)
                        ThisGame += 1
                        For ThisT = 1 To Divt(0)
                            ThisT1 = ThisT + Divl(0)
                            GameField = z + ThisT - 1
                            If GameField > Divt(1) Then GameField -= Divt(1)
                            GameField = GameField + Divl(1)
                            If GameField > 16 Then GameField = GameField
                            ' y runs on across all 16 slots, so later slots start at higher entry
                            ' numbers; the total must stay within the 2000 entries mBaseSchedule
                            ' holds.
                            y += 1
                            mBaseSchedule(y, 0, x, 3) = ThisTeam
                            mBaseSchedule(y, 1, x, 3) = ThisGame
                            If x1 Mod 2 = HomeAway Then
                                mBaseSchedule(y, 2, x, 3) = ThisT1
                                mBaseSchedule(y, 3, x, 3) = GameField
                            Else
                                mBaseSchedule(y, 2, x, 3) = GameField
                                mBaseSchedule(y, 3, x, 3) = ThisT1
                            End If


                        Next ThisT
                    Next A
                Next z
            Next x1
        Next x
    End Sub

    ''' <summary>
    ''' Merges mBaseSchedule into mMainSchedule by assigning day groups (GameCount). The surplus
    ''' within-division rounds go first, alone. Then each loop pass adds one within-division round,
    ''' one round of each compatible group of division pairs, and one round of each compatible group
    ''' of interleague pairings, each group opening a new day group. The loop ends once all three
    ''' kinds produce nothing.
    ''' </summary>
    Public Sub ExportSchedule()

        Dim G As Boolean
        Dim GG As Boolean
        Dim GGame As Integer
        Dim FileNo, fileNo1 As Integer 'Season, series
        Dim GameNo As Integer
        Dim t As Integer
        Dim ParentT As Integer
        Dim HomeAway As Integer
        Dim All(16, 3) As Integer
        Dim z, x As Integer
        Dim A As Integer
        Dim GameCount As Integer
        Dim s1 As Integer
        Dim f As Boolean
        Dim ts As Integer
        Dim ts1 As Boolean
        Dim ts2 As Integer
        Dim NullSeries As Boolean
        Dim GamePerDay As Integer

        ' FileNo ends as the highest within-division sequence number and fileNo1 as the highest
        ' division-pair one, over all conferences.
        For ParentT = 1 To glConfDB.Count - 1


            For HomeAway = 1 To 4
                For x = 1 To 2000
                    If mBaseSchedule(x, 0, HomeAway, ParentT) > FileNo Then FileNo = mBaseSchedule(x, 0, HomeAway, ParentT)
                Next x
            Next HomeAway
            For HomeAway = 5 To 10
                For x = 1 To 2000
                    If mBaseSchedule(x, 0, HomeAway, ParentT) > fileNo1 Then fileNo1 = mBaseSchedule(x, 0, HomeAway, ParentT)

                Next x
            Next HomeAway
        Next ParentT

        ' Half the surplus of within-division rounds is scheduled alone before the mixed passes.
        ' Example: 30 and 12 give 9. Math.Round rounds halves to even, so 4.5 gives 4.
        GameNo = CInt(Math.Round((FileNo - fileNo1) / 2, 0))
        ' Each of these rounds opens its own day group; ts2 counts the within-division rounds
        ' used, so the loop continues from the next one.
        For GGame = 1 To GameNo
            GameCount += 1
            ts2 += 1
            For ParentT = 1 To glConfDB.Count - 1
                For HomeAway = 1 To 4
                    For x = 1 To 2000
                        If mBaseSchedule(x, 0, HomeAway, ParentT) = GGame Then
                            mScheduleNo += 1
                            ReDim Preserve mMainSchedule(5, mScheduleNo)
                            mMainSchedule(1, mScheduleNo) = GameCount
                            mMainSchedule(2, mScheduleNo) = mBaseSchedule(x, 1, HomeAway, ParentT)
                            mMainSchedule(3, mScheduleNo) = mBaseSchedule(x, 2, HomeAway, ParentT)
                            mMainSchedule(4, mScheduleNo) = mBaseSchedule(x, 3, HomeAway, ParentT)
                        End If
                    Next x
                Next HomeAway
            Next ParentT
        Next GGame

        Do
            ' All(slot, conference) records which slots placed games in this pass. The first entry
            ' of a group finds the group's flags clear and opens a new day group; later entries
            ' share it.
            For HomeAway = 1 To 16
                All(HomeAway, 1) = 0
                All(HomeAway, 2) = 0
                All(HomeAway, 3) = 0
            Next HomeAway
            ts2 += 1
            For ParentT = 1 To glConfDB.Count - 1
                For HomeAway = 1 To 4
                    For x = 1 To 2000
                        If mBaseSchedule(x, 0, HomeAway, ParentT) = ts2 Then
                            If All(1, 1) + All(2, 1) + All(3, 1) + All(4, 1) + All(1, 2) + All(2, 2) + All(3, 2) + All(4, 2) = 0 Then
                                GameCount += 1
                            End If
                            If All(HomeAway, ParentT) = 0 Then All(HomeAway, ParentT) = 1
                            mScheduleNo += 1
                            ReDim Preserve mMainSchedule(5, mScheduleNo)
                            mMainSchedule(1, mScheduleNo) = GameCount
                            mMainSchedule(2, mScheduleNo) = mBaseSchedule(x, 1, HomeAway, ParentT)
                            mMainSchedule(3, mScheduleNo) = mBaseSchedule(x, 2, HomeAway, ParentT)
                            mMainSchedule(4, mScheduleNo) = mBaseSchedule(x, 3, HomeAway, ParentT)
                        End If
                    Next x
                Next HomeAway
            Next ParentT
            ' NullSeries becomes True once a pass finds no within-division round and is never
            ' cleared.
            If All(1, 1) + All(2, 1) + All(3, 1) + All(4, 1) = 0 Then
                If All(1, 2) + All(2, 2) + All(3, 2) + All(4, 2) = 0 Then
                    NullSeries = True
                End If
            End If

            ts += 1
            ' Pairs 1-2 with 3-4 (slots 5 and 10), 1-3 with 2-4 (6 and 9), and 1-4 with 2-3 (7 and
            ' 8): each group uses every division at most once, so it can share one day group.
            For ParentT = 1 To glConfDB.Count - 1
                For HomeAway = 1 To 2
                    If HomeAway = 1 Then A = 5
                    If HomeAway = 2 Then A = 10

                    For x = 1 To 2000
                        If mBaseSchedule(x, 0, A, ParentT) = ts Then
                            If All(5, 1) + All(10, 1) + All(5, 2) + All(10, 2) = 0 Then
                                GameCount += 1
                            End If
                            If All(A, ParentT) = 0 Then All(A, ParentT) = 1

                            mScheduleNo += 1
                            ReDim Preserve mMainSchedule(5, mScheduleNo)
                            mMainSchedule(1, mScheduleNo) = GameCount
                            mMainSchedule(2, mScheduleNo) = mBaseSchedule(x, 1, A, ParentT)
                            mMainSchedule(3, mScheduleNo) = mBaseSchedule(x, 2, A, ParentT)
                            mMainSchedule(4, mScheduleNo) = mBaseSchedule(x, 3, A, ParentT)
                        End If
                    Next x
                Next HomeAway
            Next ParentT
            For ParentT = 1 To glConfDB.Count - 1
                For HomeAway = 1 To 2
                    If HomeAway = 1 Then A = 6
                    If HomeAway = 2 Then A = 9

                    For x = 1 To 2000
                        If mBaseSchedule(x, 0, A, ParentT) = ts Then
                            If All(6, 1) + All(9, 1) + All(6, 2) + All(9, 2) = 0 Then
                                GameCount += 1
                            End If

                            If All(A, ParentT) = 0 Then All(A, ParentT) = 1

                            mScheduleNo += 1
                            ReDim Preserve mMainSchedule(5, mScheduleNo)
                            mMainSchedule(1, mScheduleNo) = GameCount
                            mMainSchedule(2, mScheduleNo) = mBaseSchedule(x, 1, A, ParentT)
                            mMainSchedule(3, mScheduleNo) = mBaseSchedule(x, 2, A, ParentT)
                            mMainSchedule(4, mScheduleNo) = mBaseSchedule(x, 3, A, ParentT)
                        End If
                    Next x
                Next HomeAway
            Next ParentT

            For ParentT = 1 To glConfDB.Count - 1
                For HomeAway = 1 To 2
                    If HomeAway = 1 Then A = 7
                    If HomeAway = 2 Then A = 8
                    For x = 1 To 2000
                        If mBaseSchedule(x, 0, A, ParentT) = ts Then
                            If All(7, 1) + All(8, 1) + All(7, 2) + All(8, 2) = 0 Then
                                GameCount += 1
                            End If
                            If All(A, ParentT) = 0 Then All(A, ParentT) = 1
                            mScheduleNo += 1
                            ReDim Preserve mMainSchedule(5, mScheduleNo)
                            mMainSchedule(1, mScheduleNo) = GameCount
                            mMainSchedule(2, mScheduleNo) = mBaseSchedule(x, 1, A, ParentT)
                            mMainSchedule(3, mScheduleNo) = mBaseSchedule(x, 2, A, ParentT)
                            mMainSchedule(4, mScheduleNo) = mBaseSchedule(x, 3, A, ParentT)
                        End If
                    Next x
                Next HomeAway
            Next ParentT
            ' ts1 likewise becomes and stays True once a pass places no division-pair games.
            If All(5, 1) + All(6, 1) + All(7, 1) + All(8, 1) + All(9, 1) + All(10, 1) = 0 Then
                If All(5, 2) + All(6, 2) + All(7, 2) + All(8, 2) + All(9, 2) + All(10, 2) = 0 Then
                    ts1 = True
                End If
            End If

            GamePerDay += 1
            ' Interleague slots are grouped so each first-conference division meets a different
            ' second-conference division: {1, 6, 11, 16} pairs 1-1, 2-2, 3-3, 4-4, and {2, 5, 12,
            ' 15} pairs 1-2, 2-1, 3-4, 4-3; the next two groups follow the same pattern.
            For HomeAway = 1 To 4
                If HomeAway = 1 Then A = 1
                If HomeAway = 2 Then A = 6
                If HomeAway = 3 Then A = 11
                If HomeAway = 4 Then A = 16
                For x = 1 To 2000
                    If mBaseSchedule(x, 0, A, 3) = GamePerDay Then
                        If All(1, 3) + All(6, 3) + All(11, 3) + All(16, 3) = 0 Then
                            GameCount += 1
                        End If
                        If All(A, 3) = 0 Then All(A, 3) = 1
                        mScheduleNo += 1
                        ReDim Preserve mMainSchedule(5, mScheduleNo)
                        mMainSchedule(1, mScheduleNo) = GameCount
                        mMainSchedule(2, mScheduleNo) = mBaseSchedule(x, 1, A, 3)
                        mMainSchedule(3, mScheduleNo) = mBaseSchedule(x, 2, A, 3)
                        mMainSchedule(4, mScheduleNo) = mBaseSchedule(x, 3, A, 3)
                    End If
                Next x
            Next HomeAway

            For HomeAway = 1 To 4
                If HomeAway = 1 Then A = 2
                If HomeAway = 2 Then A = 5
                If HomeAway = 3 Then A = 12
                If HomeAway = 4 Then A = 15
                For x = 1 To 2000
                    If mBaseSchedule(x, 0, A, 3) = GamePerDay Then
                        If All(2, 3) + All(5, 3) + All(12, 3) + All(15, 3) = 0 Then
                            GameCount += 1
                        End If
                        If All(A, 3) = 0 Then All(A, 3) = 1
                        mScheduleNo += 1
                        ReDim Preserve mMainSchedule(5, mScheduleNo)
                        mMainSchedule(1, mScheduleNo) = GameCount
                        mMainSchedule(2, mScheduleNo) = mBaseSchedule(x, 1, A, 3)
                        mMainSchedule(3, mScheduleNo) = mBaseSchedule(x, 2, A, 3)
                        mMainSchedule(4, mScheduleNo) = mBaseSchedule(x, 3, A, 3)
                    End If
                Next x
            Next HomeAway

            For HomeAway = 1 To 4
                If HomeAway = 1 Then A = 3
                If HomeAway = 2 Then A = 8
                If HomeAway = 3 Then A = 9
                If HomeAway = 4 Then A = 14
                For x = 1 To 2000
                    If mBaseSchedule(x, 0, A, 3) = GamePerDay Then
                        If All(3, 3) + All(8, 3) + All(9, 3) + All(14, 3) = 0 Then
                            GameCount += 1
                        End If
                        If All(A, 3) = 0 Then All(A, 3) = 1
                        mScheduleNo += 1
                        ReDim Preserve mMainSchedule(5, mScheduleNo)
                        mMainSchedule(1, mScheduleNo) = GameCount
                        mMainSchedule(2, mScheduleNo) = mBaseSchedule(x, 1, A, 3)
                        mMainSchedule(3, mScheduleNo) = mBaseSchedule(x, 2, A, 3)
                        mMainSchedule(4, mScheduleNo) = mBaseSchedule(x, 3, A, 3)
                    End If
                Next x
            Next HomeAway

            For HomeAway = 1 To 4
                If HomeAway = 1 Then A = 4
                If HomeAway = 2 Then A = 7
                If HomeAway = 3 Then A = 10
                If HomeAway = 4 Then A = 13
                For x = 1 To 2000
                    If mBaseSchedule(x, 0, A, 3) = GamePerDay Then
                        If All(4, 3) + All(7, 3) + All(10, 3) + All(13, 3) = 0 Then
                            GameCount += 1
                        End If
                        If All(A, 3) = 0 Then All(A, 3) = 1
                        mScheduleNo += 1
                        ReDim Preserve mMainSchedule(5, mScheduleNo)
                        mMainSchedule(1, mScheduleNo) = GameCount
                        mMainSchedule(2, mScheduleNo) = mBaseSchedule(x, 1, A, 3)
                        mMainSchedule(3, mScheduleNo) = mBaseSchedule(x, 2, A, 3)
                        mMainSchedule(4, mScheduleNo) = mBaseSchedule(x, 3, A, 3)
                    End If
                Next x
            Next HomeAway


            ' GG is recomputed every pass; the loop ends on the first pass with no interleague
            ' games once the other two kinds have run out.
            GG = True
            For HomeAway = 1 To 16
                If All(HomeAway, 3) > 0 Then GG = False
            Next HomeAway
        Loop Until NullSeries = True And ts1 = True And GG

    End Sub

    ''' <summary>
    ''' Sorts mMainSchedule by day group then game number through the index array g1, turns that
    ''' order into day numbers with random off days, and writes day,team,team lines. Output goes to
    ''' Schedule_Generated.txt and, if a name was typed, to a reusable file in Season_C.
    ''' </summary>
    Public Sub BuildSchedule()
        Dim g1() As Integer
        ReDim g1(mScheduleNo)

        Dim f1 As Boolean
        Dim x, A, B As Integer
        Dim bDone As Boolean

        For x = 1 To mScheduleNo
            g1(x) = x
        Next x
        ' Bubble sort on g1 that swaps only on strictly greater keys, so rows with equal keys keep
        ' their export order.
        Do
            f1 = True

            For x = 1 To mScheduleNo - 1
                Dim f2 As Boolean
                f2 = False
                If mMainSchedule(1, g1(x)) > mMainSchedule(1, g1(x + 1)) Then
                    f2 = True
                End If
                If mMainSchedule(1, g1(x)) = mMainSchedule(1, g1(x + 1)) Then
                    If mMainSchedule(2, g1(x)) > mMainSchedule(2, g1(x + 1)) Then
                        f2 = True
                    End If
                End If
                If f2 = True Then
                    A = g1(x)
                    g1(x) = g1(x + 1)
                    g1(x + 1) = A
                    f1 = False
                End If
            Next x

        Loop Until f1 = True

        mMainSchedule(2, g1(1)) = 0
        Dim xGame As Integer = 0
        ' A1 counts day changes down to an extra empty day and is reseeded from 3 + fRand(14) each
        ' time it reaches 0.
        Dim A1 As Integer = CInt(3 + fRand(14))
        For x = 2 To mScheduleNo

            ' A new day starts whenever the day group or game number differs from the previous
            ' row, so the games of one series land on consecutive days. Example with A1 = 3: three
            ' changes give days 1, 2 and 4, leaving day 3 empty.
            If Not (mMainSchedule(2, g1(x)) = mMainSchedule(2, g1(x - 1))) Or Not (mMainSchedule(1, g1(x)) = mMainSchedule(1, g1(x - 1))) Then

                bDone = False


                If bDone = False Then
                    xGame += 1
                    A1 -= 1
                    If A1 = 0 Then
                        xGame += 1
                        A1 = CInt(3 + fRand(14))
                    End If
                End If
            End If
            ' Rows before the first change keep day 0, which ActuallyImportSchedule places on the
            ' start date.
            mMainSchedule(5, g1(x)) = xGame
        Next x

        mFileN = Trim(mSaveFN)
        ' Saved formats go to Season_C as Schedule_<name>.txt, the pattern SetUpSchedule strips
        ' when listing them.
        If mFileN <> "" Then
            Dim f3 As New FileStream(glUserPath & "\Season_C\Schedule_" & mFileN & ".txt", FileMode.Create)
            Dim r3 As New StreamWriter(f3)
            For x = 1 To mScheduleNo
                r3.WriteLine(Format(mMainSchedule(5, g1(x)), "") & "," & Format(mMainSchedule(3, g1(x)), "") & "," & Format(mMainSchedule(4, g1(x)), ""))
            Next x
            r3.Close()
            r3 = Nothing
            f3.Close()
            f3 = Nothing
        End If

        ' Written on every run; ShowSeasonReset reports it, and ActuallyImportSchedule converts
        ' and deletes it.
        Dim f4 As New FileStream(glUserPath & "\Seasons\" & glYear & "\Schedule_Generated.txt", FileMode.Create)
        Dim r4 As New StreamWriter(f4)
        For x = 1 To mScheduleNo
            r4.WriteLine(Format(mMainSchedule(5, g1(x)), "") & "," & Format(mMainSchedule(3, g1(x)), "") & "," & Format(mMainSchedule(4, g1(x)), ""))
        Next x
        r4.Close()

    End Sub
    Private Sub ScheduleNameChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)

        ' Kept as typed; BuildSchedule trims it.
        mSaveFN = CStr(sender.text)

    End Sub

    Private Sub ScheduleChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)

        Dim o As Object = CType(sender, FrameworkElement).Tag
        ' Tag is the mGames index, and non-numeric text counts as 0 through Val. Every edit
        ' recomputes the totals.
        mGames(CInt(Val(o))) = CInt(Val(sender.text))


        RecalculateGames()
    End Sub

    ''' <summary>
    ''' Copies a saved format over Schedule_Generated.txt, with an empty name meaning the combo-box
    ''' choice; conversion happens later in ActuallyImportSchedule.
    ''' </summary>
    Public Sub ImportSchedule(ByVal sSched As String) 'Import a schedule.

        bImportSchedule = True
        If sSched = "" Then
            ' mScheduleSel is 1-based, matching mSchedules.
            sSched = mSchedules(mScheduleSel)
        End If
        Dim sTarget As String = glUserPath & "Season_C\Schedule_" & sSched & ".txt"

        Dim sTarget2 As String = glUserPath & "\Seasons\" & glYear & "\Schedule_Generated.txt"
        KillFile(sTarget2)
        FileCopy(sTarget, sTarget2)

    End Sub
    ''' <summary>
    ''' Replaces glScheduleDB with the games in Schedule_Generated.txt, each line holding
    ''' day,team,team. The date comes from calling DatePlus day-count times from the season start in
    ''' glMiscDB. MapSchedule turns team positions into team indexes, and the file is then deleted,
    ''' so it is used once.
    ''' </summary>
    Public Sub ActuallyImportSchedule()

        glScheduleDB.Clear()
        ' Index 0 holds an empty placeholder; games start at index 1, as the loops elsewhere
        ' expect.
        glScheduleDB.Add(New c_ScheduleDB)
        Dim sFileR As String = glUserPath & "\Seasons\" & glYear & "\Schedule_Generated.txt"

        If File.Exists(sFileR) Then

            Dim F1 As New FileStream(sFileR, FileMode.Open)
            Dim R1 As New StreamReader(F1)
            Do Until R1.EndOfStream
                Dim s1 As String = R1.ReadLine
                Dim sArray() As String = Split(s1, ",")
                Dim g1 As Integer = CInt(Val(sArray(0)))

                ' Lines whose first field is not a number (Val gives 0 but the text is not "0")
                ' are skipped, such as a header.
                If g1 = 0 And sArray(0) <> "0" Then Continue Do
                Dim Tr1 As Integer = CInt(Val(sArray(1)))
                Dim Tr2 As Integer = CInt(Val(sArray(2)))

                glScheduleDB.Add(New c_ScheduleDB)
                ' The date is reset for every line, so each day count is measured from the season
                ' start, not from the previous game.
                glData.Day = glMiscDB.StartD
                glData.Month = glMiscDB.StartM
                glData.Year = glMiscDB.StartY

                For x1 As Integer = 1 To g1
                    Call DatePlus()
                Next x1

                glScheduleDB(glScheduleDB.Count - 1).Team(0) = Tr1
                glScheduleDB(glScheduleDB.Count - 1).Team(1) = Tr2
                glScheduleDB(glScheduleDB.Count - 1).Day = glData.Day
                glScheduleDB(glScheduleDB.Count - 1).Day = glData.Day
                glScheduleDB(glScheduleDB.Count - 1).Month = glData.Month
                glScheduleDB(glScheduleDB.Count - 1).Year = glData.Year
            Loop
            R1.Close()
            F1.Close()
            R1 = Nothing
            F1 = Nothing
            MapSchedule()
            glSeasonOptions.RealLU = False
            KillFile(sFileR)
        End If
    End Sub

    ''' <summary>
    ''' Copies the box values into mSchedGames and computes how many games one team in each of the
    ''' eight division slots plays. That is games per division rival times (size - 1), plus games
    ''' per opponent times the opposing division's size for every other division and interleague
    ''' division. The totals go to labels g0–g7 and set the Generate button's opacity.
    ''' </summary>
    Public Sub RecalculateGames()
        Dim x As Integer
        Dim y As Integer
        Dim t(7) As Integer
        Dim f As Boolean
        mSchedGames(1, 1) = mGames(0) 'AAA vs AAB
        mSchedGames(2, 1) = mGames(4) 'ABA vs ABB
        mSchedGames(3, 1) = mGames(7) 'ACA vs ACB
        mSchedGames(4, 1) = mGames(9) 'ADA vs ADB
        mSchedGames(5, 1) = mGames(1) 'AAA vs ABA
        mSchedGames(6, 1) = mGames(2) 'AAA vs ACA
        mSchedGames(7, 1) = mGames(3) 'AAA vs ADA
        mSchedGames(8, 1) = mGames(5) 'ABA vs ACA
        mSchedGames(9, 1) = mGames(6) 'ABA vs ADA
        mSchedGames(10, 1) = mGames(8) 'ACA vs ADA

        ' Example: slot 1 has 5 teams, value 10 inside the division and 6 against a 5-team slot 2,
        ' others 0, giving 10 * 4 + 6 * 5 = 70.
        y = mSchedGames(1, 1) * (mSchedTeams(1, 0) - 1)
        y = y + (mSchedGames(5, 1) * mSchedTeams(2, 0))
        y = y + (mSchedGames(6, 1) * mSchedTeams(3, 0))
        y = y + (mSchedGames(7, 1) * mSchedTeams(4, 0))

        t(0) = y

        y = (mSchedGames(2, 1) * (mSchedTeams(2, 0) - 1))
        y = y + (mSchedGames(5, 1) * mSchedTeams(1, 0))
        y = y + (mSchedGames(8, 1) * mSchedTeams(3, 0))
        y = y + (mSchedGames(9, 1) * mSchedTeams(4, 0))

        t(1) = y

        y = mSchedGames(3, 1) * (mSchedTeams(3, 0) - 1)
        y = y + (mSchedGames(6, 1) * mSchedTeams(1, 0))
        y = y + (mSchedGames(8, 1) * mSchedTeams(2, 0))
        y = y + (mSchedGames(10, 1) * mSchedTeams(4, 0))

        t(2) = y

        y = mSchedGames(4, 1) * (mSchedTeams(4, 0) - 1)
        y = y + (mSchedGames(7, 1) * mSchedTeams(1, 0))
        y = y + (mSchedGames(9, 1) * mSchedTeams(2, 0))
        y = y + (mSchedGames(10, 1) * mSchedTeams(3, 0))

        t(3) = y

        mSchedGames(1, 2) = mGames(10) 'AAA vs AAB
        mSchedGames(2, 2) = mGames(14) 'ABA vs ABB
        mSchedGames(3, 2) = mGames(17) 'ACA vs ACB
        mSchedGames(4, 2) = mGames(19) 'ADA vs ADB
        mSchedGames(5, 2) = mGames(11) 'AAA vs ABA
        mSchedGames(6, 2) = mGames(12) 'AAA vs ACA
        mSchedGames(7, 2) = mGames(13) 'AAA vs ADA
        mSchedGames(8, 2) = mGames(15) 'ABA vs ACA
        mSchedGames(9, 2) = mGames(16) 'ABA vs ADA
        mSchedGames(10, 2) = mGames(18) 'ACA vs ADA

        y = (mSchedGames(1, 2) * (mSchedTeams(5, 0) - 1))
        y = y + (mSchedGames(5, 2) * mSchedTeams(6, 0))
        y = y + (mSchedGames(6, 2) * mSchedTeams(7, 0))
        y = y + (mSchedGames(7, 2) * mSchedTeams(8, 0))

        t(4) = y

        y = (mSchedGames(2, 2) * (mSchedTeams(6, 0) - 1))
        y = y + (mSchedGames(5, 2) * mSchedTeams(5, 0))
        y = y + (mSchedGames(8, 2) * mSchedTeams(7, 0))
        y = y + (mSchedGames(9, 2) * mSchedTeams(8, 0))

        t(5) = y

        y = mSchedGames(3, 2) * (mSchedTeams(7, 0) - 1)
        y = y + (mSchedGames(6, 2) * mSchedTeams(5, 0))
        y = y + (mSchedGames(8, 2) * mSchedTeams(6, 0))
        y = y + (mSchedGames(10, 2) * mSchedTeams(8, 0))

        t(6) = y

        y = mSchedGames(4, 2) * (mSchedTeams(8, 0) - 1)
        y = y + (mSchedGames(7, 2) * mSchedTeams(5, 0))
        y = y + (mSchedGames(9, 2) * mSchedTeams(6, 0))
        y = y + (mSchedGames(10, 2) * mSchedTeams(7, 0))

        t(7) = y

        ' Box 19 + k feeds interleague row k = (a-1)*4 + b. First-conference division a adds its
        ' four consecutive rows, and second-conference division b adds rows b, b+4, b+8 and b+12.
        For x = 1 To 16
            mSchedGames(x, 3) = mGames(19 + x)

        Next x
        y = t(0)
        y = y + (mSchedGames(1, 3) * mSchedTeams(5, 0))
        y = y + (mSchedGames(2, 3) * mSchedTeams(6, 0))
        y = y + (mSchedGames(3, 3) * mSchedTeams(7, 0))
        y = y + (mSchedGames(4, 3) * mSchedTeams(8, 0))

        t(0) = y

        y = t(1)
        y = y + (mSchedGames(5, 3) * mSchedTeams(5, 0))
        y = y + (mSchedGames(6, 3) * mSchedTeams(6, 0))
        y = y + (mSchedGames(7, 3) * mSchedTeams(7, 0))
        y = y + (mSchedGames(8, 3) * mSchedTeams(8, 0))

        t(1) = y

        y = t(2)
        y = y + (mSchedGames(9, 3) * mSchedTeams(5, 0))
        y = y + (mSchedGames(10, 3) * mSchedTeams(6, 0))
        y = y + (mSchedGames(11, 3) * mSchedTeams(7, 0))
        y = y + (mSchedGames(12, 3) * mSchedTeams(8, 0))

        t(2) = y

        y = t(3)
        y = y + (mSchedGames(13, 3) * mSchedTeams(5, 0))
        y = y + (mSchedGames(14, 3) * mSchedTeams(6, 0))
        y = y + (mSchedGames(15, 3) * mSchedTeams(7, 0))
        y = y + (mSchedGames(16, 3) * mSchedTeams(8, 0))

        t(3) = y

        y = t(4)
        y = y + (mSchedGames(1, 3) * mSchedTeams(1, 0))
        y = y + (mSchedGames(5, 3) * mSchedTeams(2, 0))
        y = y + (mSchedGames(9, 3) * mSchedTeams(3, 0))
        y = y + (mSchedGames(13, 3) * mSchedTeams(4, 0))

        t(4) = y

        y = t(5)
        y = y + (mSchedGames(2, 3) * mSchedTeams(1, 0))
        y = y + (mSchedGames(6, 3) * mSchedTeams(2, 0))
        y = y + (mSchedGames(10, 3) * mSchedTeams(3, 0))
        y = y + (mSchedGames(14, 3) * mSchedTeams(4, 0))

        t(5) = y

        y = t(6)
        y = y + (mSchedGames(3, 3) * mSchedTeams(1, 0))
        y = y + (mSchedGames(7, 3) * mSchedTeams(2, 0))
        y = y + (mSchedGames(11, 3) * mSchedTeams(3, 0))
        y = y + (mSchedGames(15, 3) * mSchedTeams(4, 0))

        t(6) = y

        y = t(7)
        y = y + (mSchedGames(4, 3) * mSchedTeams(1, 0))
        y = y + (mSchedGames(8, 3) * mSchedTeams(2, 0))
        y = y + (mSchedGames(12, 3) * mSchedTeams(3, 0))
        y = y + (mSchedGames(16, 3) * mSchedTeams(4, 0))

        t(7) = CInt(Format(y, ""))

        ' The button is lit only when every division that has teams totals from 1 to 200; empty
        ' slots are ignored.
        f = True
        For x = 0 To 7
            If mSchedTeams(x + 1, 0) > 0 Then
                If t(x) = 0 Then f = False
            End If
            If mSchedTeams(x + 1, 0) > 0 Then
                If t(x) > 200 Then f = False
            End If
        Next x

        ' Labels are found by name, and only those created by SetUpSchedule, flagged in mCapt, are
        ' written.
        For x = 0 To 7
            Dim s As String = "g" & Format(x, "")
            If mCapt(x) = True Then glSeasonW.FindName(s).text = Format(t(x), "") 'Total number of games counter.
        Next x

        If f Then
            glSeasonW.FindName("SeasonScheduleGenerate").opacity = 1
        Else
            glSeasonW.FindName("SeasonScheduleGenerate").opacity = 0.2
        End If
    End Sub
    ''' <summary>
    ''' Converts schedule team numbers, which count teams in conference-then-division order as the
    ''' mSchedTeams offsets do, into glTeamsDB indexes; t(k) becomes the index of the k-th team in
    ''' that order. Example: team 1 in conference 2 and teams 2 and 3 in conference 1 give t = 2, 3,
    ''' 1, so schedule team 1 becomes index 2.
    ''' </summary>
    Public Sub MapSchedule()

        Dim bSwap As Boolean
        Dim f As Boolean
        Dim x As Integer
        Dim t() As Integer
        Dim pCopy As Integer
        Dim z As Integer
        ReDim t(glTeamsDB.Count - 1)
        For x = 1 To glTeamsDB.Count - 1
            t(x) = x
        Next x

        ' Bubble sort by Conf then Div that swaps only on strict differences, so teams within one
        ' division keep their index order.
        Do
            bSwap = True
            For x = 1 To glTeamsDB.Count - 1 - 1
                f = False
                If glTeamsDB(t(x)).Conf > glTeamsDB(t(x + 1)).Conf Then
                    f = True
                End If
                If glTeamsDB(t(x)).Conf = glTeamsDB(t(x + 1)).Conf Then
                    If glTeamsDB(t(x)).Div > glTeamsDB(t(x + 1)).Div Then
                        f = True
                    End If
                End If
                If f = True Then
                    pCopy = t(x)
                    t(x) = t(x + 1)
                    t(x + 1) = pCopy
                    bSwap = False
                End If
            Next x
        Loop Until bSwap = True
        For x = 1 To glScheduleDB.Count - 1
            ' Schedule team numbers must lie from 1 to the team count to index t.
            glScheduleDB(x).Team(0) = t(glScheduleDB(x).Team(0))
            glScheduleDB(x).Team(1) = t(glScheduleDB(x).Team(1))

        Next x
    End Sub

    ''' <summary>
    ''' Checks a saved format against the current league: every team number from 1 to the team count
    ''' must appear, and none above it. Example: with 30 teams, each of 1–30 must be present and 31
    ''' and 32 absent. A number of 33 or more fails at once, and a non-numeric team field makes CInt
    ''' throw, which SetUpSchedule's Catch turns into a skip.
    ''' </summary>
    Public Function fScheduleOK(ByVal sSched As String) As Boolean
        'Analyses the content of a schedule file and determines if it is appropriate for use in a replay.
        fScheduleOK = True
        Dim iSchedTeams(32) As Integer
        Dim sDTFile As String = glUserPath & "Season_C\Schedule_" & sSched & ".txt"


        Dim F1 As New FileStream(sDTFile, FileMode.Open)
        Dim R1 As New StreamReader(F1)
        Try
        Do Until R1.EndOfStream
            Dim s1 As String = R1.ReadLine
            Dim sArray() As String = Split(s1, ",")

            ' Header or other non-numeric lines are skipped the same way ActuallyImportSchedule
            ' skips them.
            If Val(sArray(0)) = 0 And sArray(0) <> "0" Then Continue Do

            If Val(sArray(1)) < 33 Then 'Number of teams in expansion that can be used
                iSchedTeams(CInt(sArray(1))) += 1
            Else
                fScheduleOK = False
            End If

            If Val(sArray(2)) < 33 Then 'Number of teams in expansion that can be used
                iSchedTeams(CInt(sArray(2))) += 1
            Else
                fScheduleOK = False
            End If

        Loop
        Finally
            ' Reader and stream are closed even when a bad line throws.
            R1.Close()
            F1.Close()
        End Try
        R1 = Nothing
        F1 = Nothing
        For x As Integer = 1 To 32
            If x <= glTeamsDB.Count - 1 Then
                If iSchedTeams(x) = 0 Then fScheduleOK = False
            Else
                If iSchedTeams(x) > 0 Then fScheduleOK = False
            End If
        Next x
    End Function


End Module
