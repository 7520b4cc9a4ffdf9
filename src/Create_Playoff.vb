' Builds and runs a WPF screen for laying out a post-season bracket of 62 slots in five rounds,
' then turns that bracket into a new playoff season. Slots 1–32 form round 1, 33–48 round 2, 49–56
' round 3, 57–60 round 4 and 61–62 the final; series j joins slots 2j-1 and 2j and has its game
' string in mSchedB(j). ShowCreatePlayoff loads slot-disabling lists and single teams, builds the
' grid, then applies defaults. After that, clicks on the team and seed lists set a pending pick,
' which the next slot click places; ShowBracketTeams recomputes which slots are enabled and
' CheckSave shows the Save button only when the bracket and schedule strings are complete.
' CreatePlayoff validates the name and date, and FinalisePlayoff reads the same module arrays to
' build teams, schedule and playoff settings.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Create_Playoff
    ''' <summary>
    ''' Seed and team cells for bracket slots 1–62; index 0 is never filled, so slot numbers index
    ''' directly.
    ''' </summary>
    Private mSeedB(62) As Border
    Private mTeamB(62) As Border
    ''' <summary>
    ''' Schedule text boxes for series 1–31; index 32 is allocated but never created.
    ''' </summary>
    Private mSchedB(32) As Border
    Private mDayB(5) As Border
    ''' <summary>
    ''' Per-round header cells for rounds 1–5: editable round name, rest-day count and series
    ''' length.
    ''' </summary>
    Private mRoundNT(5) As Border
    Private mSeriesLB(5) As Border
    ''' <summary>
    ''' Right-hand pick lists: up to 32 teams from the current source and seeds 1–32.
    ''' </summary>
    Private mTeamListB(32) As Border
    Private mSeedListB(32) As Border
    ''' <summary>
    ''' Pending picks from the side lists; 0 means nothing is picked, and each is reset to 0 once
    ''' placed into a slot.
    ''' </summary>
    Private mThisSeed As Integer
    Private mThisTeam As Integer
    ''' <summary>
    ''' Per-slot state: chosen seed and team number (0 = empty), plus cached short name and colours
    ''' of the placed team.
    ''' </summary>
    Private mSeed(62) As Integer
    Private mTeam(62) As Integer
    Private mTeamN(62) As String
    Private mteamBC(62) As Color
    Private mTeamFC(62) As Color
    ''' <summary>
    ''' Combo index the slot's team came from: 0 for single teams, n for glSeasons(n-1).
    ''' </summary>
    Private mYear(62) As Integer
    ''' <summary>
    ''' Series length per round, kept odd between 1 and 9 by OnGameNo_Click, and rest days per
    ''' round, never below 0.
    ''' </summary>
    Private mRoundG(5) As Integer
    Private mDays(5) As Integer
    ''' <summary>
    ''' One line per slot from playoff.dat, read as consecutive two-character slot numbers; when
    ''' that slot holds a team, each listed slot is disabled.
    ''' </summary>
    Private mES(62) As String
    ''' <summary>
    ''' Recomputed by ShowBracketTeams; CheckSave and FinalisePlayoff both ignore disabled slots
    ''' even if they still hold a team.
    ''' </summary>
    Private mEnabled(62) As Boolean
    ''' <summary>
    ''' Single teams loaded from the user's Teams folder; item 0 is a placeholder so item i lines up
    ''' with glTeamsDB(i) after PlayoffTeam rebuilds it.
    ''' </summary>
    Private mST As New Collection(Of c_SingleTeam)

    ''' <summary>
    ''' Loads data first because SetPlayoffGrids reads mST to choose the default source, and
    ''' SetDefaults must come last because it writes into borders the grid builder creates.
    ''' </summary>
    Public Sub ShowCreatePlayoff()
        Dim msg As String = ""
        Dim fs500 As New FileStream(glPath + "Data\playoff.dat", FileMode.OpenOrCreate, FileAccess.Read)
        Dim inStream500 As New StreamReader(fs500)

        ' If the file has fewer than 62 lines, ReadLine gives Nothing, and ShowBracketTeams treats
        ' that as an empty list (length 0) that disables nothing.
        For j = 1 To 62
            mES(j) = inStream500.ReadLine
        Next
        inStream500.Close()
        fs500.Close()
        ' The placeholder at index 0 keeps mST.Count - 1 equal to the number of single teams
        ' loaded.
        mST.Clear()
        mST.Add(New c_SingleTeam)

        Dim di_team As New IO.DirectoryInfo(glUserPath + "Teams")
        Dim aryfi_team As IO.FileInfo() = di_team.GetFiles("*.rst")
        Dim fi_team As IO.FileInfo

        For Each fi_team In aryfi_team
            Dim FileName As String = Left(fi_team.Name, Len(fi_team.Name) - 4)
            msg = FileName
            Dim Index As Integer
            ' Each .rst file adds one entry, filled in place by LSBinary at the last index.
            mST.Add(New c_SingleTeam)
            Index = mST.Count - 1
            LSBinary(mST(Index), fi_team.FullName, True)
        Next

        msg = "Main Screen"
        HideMainScreen()
        msg = "Season Header"
        DisplaySeasonHeader()
        msg = "PLayoff Grid"
        SetPlayoffGrids()
        msg = "Defaults"
        SetDefaults()
    End Sub
    ''' <summary>
    ''' Overwrites the "2" and "5" the grid builder put in the round headers and clears every slot
    ''' back to empty.
    ''' </summary>
    Public Sub SetDefaults()
        For i = 1 To 5
            ' Digits of "55577" give series lengths 5, 5, 5, 7, 7 for rounds 1–5; "02222" gives 0
            ' rest days for round 1 and 2 for the others.
            mRoundG(i) = Val(Mid("55577", i, 1))
            SetBorderTB(mSeriesLB(i), Format(mRoundG(i)), Colors.Black, Colors.Transparent)
            SetBorderTextBox(mRoundNT(i), "Round " + Format(i), Colors.Black, Colors.Transparent)
            mDays(i) = Val(Mid("02222", i, 1))
            SetBorderTB(mDayB(i), Format(mDays(i)), Colors.Black, Colors.Transparent)
            ' Regenerates every schedule string in round i to match the new series length,
            ' replacing any edits.
            SetRoundDates(i)
        Next i
        ' Clears slot state but not the slot tags or colours; those are reset by the next
        ' ShowBracketTeams call.
        For i = 1 To 62
            mTeam(i) = 0
            mYear(i) = 0
            mSeed(i) = 0
            SetBorderTB(mTeamB(i), "", Colors.Black, Colors.Transparent)
            SetBorderTB(mSeedB(i), "-", Colors.Black, Colors.Transparent)
        Next
    End Sub
    ''' <summary>
    ''' Reuses the shared exhibition header area with this screen's title.
    ''' </summary>
    Public Sub DisplaySeasonHeader()
        With glSeasonW
            SetHeader(.bdrExhibition, .imgExhibitionLogo)
            .lblExhibitionName.FontSize = GetFontSize(20, False)
            .lblExhibitionName.Foreground = Brushes.White
            .lblExhibitionName.Content = "Post Season Creation Screen"
        End With
    End Sub
    ''' <summary>
    ''' Builds the whole screen inside g_Exhibition; ErrorNo marks the stage reached, so the single
    ''' Catch can report where construction failed.
    ''' </summary>
    Public Sub SetPlayoffGrids()
        Dim ErrorNo As Integer = 0
        Try
            ' Row heights scale with the window: standard rows are 1/40 of its height, and cells
            ' are a little smaller at 1/41 so they fit inside their rows.
            Dim Height = CInt(glSeasonW.ActualHeight / 40)
            Dim HeightT = CInt(glSeasonW.ActualHeight / 41)
            ErrorNo = 1
            With glSeasonW.g_Exhibition
                .VerticalAlignment = VerticalAlignment.Stretch
                .HorizontalAlignment = HorizontalAlignment.Stretch
                .Margin = New Thickness(3)
                .Children.Clear()
                .RowDefinitions.Clear()
                .ColumnDefinitions.Clear()

                ErrorNo = 2
                Dim rd As RowDefinition
                Dim cd As ColumnDefinition

                ' Rows 0–1 hold the top bar and round headers at 1.5× height; rows 2–33 hold the
                ' 32 first-round slots, one per row.
                For i As Integer = 0 To 34
                    rd = New RowDefinition()
                    Select Case i
                        Case 0, 1
                            rd.Height = New GridLength(Height * 1.5)
                        Case Else
                            rd.Height = New GridLength(Height)
                    End Select

                    .RowDefinitions.Add(rd)
                Next

                ErrorNo = 3
                ' Each round uses three columns (seed 0.2, team 0.5, schedule 0.9 star): round 1
                ' in columns 0–2, round 2 in 3–5, up to the final's 12–14; columns 15 and 16 hold
                ' the seed and team pick lists.
                For i As Integer = 0 To 16
                    cd = New ColumnDefinition()
                    Select Case i
                        Case 0, 3, 6, 9, 12 : cd.Width = New GridLength(0.2, GridUnitType.Star)
                        Case 1, 4, 7, 10, 13, 16 : cd.Width = New GridLength(0.5, GridUnitType.Star)
                        Case 2, 5, 8, 11, 14 : cd.Width = New GridLength(0.9, GridUnitType.Star)
                        Case 15 : cd.Width = New GridLength(0.3, GridUnitType.Star)
                    End Select
                    .ColumnDefinitions.Add(cd)
                Next

                ' Translucent backdrop behind the bracket area only: rows 2–33, columns 0–14.
                Dim bdr As New Border
                bdr.Background = New Windows.Media.SolidColorBrush(Colors.Black)
                bdr.Background.Opacity = 0.3
                Grid.SetRow(bdr, 2)
                Grid.SetColumn(bdr, 0)
                Grid.SetRowSpan(bdr, 32)
                Grid.SetColumnSpan(bdr, 15)
                .Children.Add(bdr)

                ErrorNo = 4
                ' Pick-list row i sits beside first-round slot i, so list entry t lives in grid
                ' row t + 1.
                For i As Integer = 1 To 32
                    mSeedListB(i) = New Border
                    mTeamListB(i) = New Border
                    With mSeedListB(i)
                        .BorderThickness = New Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Background = Brushes.White
                        .Margin = New Thickness(5, 0, 5, 0)
                        .SnapsToDevicePixels = True
                        .HorizontalAlignment = HorizontalAlignment.Stretch
                        .Height = HeightT
                        .VerticalAlignment = VerticalAlignment.Center
                        Grid.SetRow(mSeedListB(i), i + 1)
                        Grid.SetColumn(mSeedListB(i), 15)
                        ' The tag carries the seed number, which OnSeedList_Click reads back with
                        ' Val.
                        .Tag = Format(i)
                        AddHandler .MouseDown, AddressOf OnSeedList_Click
                        AddBorderTB(mSeedListB(i))
                        SetBorderTB(mSeedListB(i), Format(i), Colors.Black, Colors.Transparent)
                    End With

                    With mTeamListB(i)
                        .BorderThickness = New Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Background = Brushes.White
                        .Margin = New Thickness(5, 0, 5, 0)
                        .SnapsToDevicePixels = True
                        .HorizontalAlignment = HorizontalAlignment.Stretch
                        .Height = HeightT
                        .VerticalAlignment = VerticalAlignment.Center
                        Grid.SetRow(mTeamListB(i), i + 1)
                        Grid.SetColumn(mTeamListB(i), 16)
                        AddBorderTB(mTeamListB(i))
                        SetBorderTB(mTeamListB(i), "", Colors.Black, Colors.Transparent)
                        ' Team-list tags are set later by ShowPlayoffTeams, which uses an empty
                        ' tag to mark teams already placed.
                        AddHandler .MouseDown, AddressOf OnTeamList_Click

                    End With
                    .Children.Add(mSeedListB(i))
                    .Children.Add(mTeamListB(i))
                Next i

                ErrorNo = 5
                ' Top bar with the name and start-date boxes and the source combo, spread across
                ' every column.
                Dim stkF As New StackPanel
                Dim stk As New StackPanel
                stkF.Orientation = Orientation.Horizontal
                stkF.Children.Add(stk)
                stk.Orientation = Orientation.Horizontal
                stk.Background = New Windows.Media.SolidColorBrush(Colors.Black)
                stk.Background.Opacity = 0.2
                Grid.SetColumnSpan(stkF, 50)
                stkF.HorizontalAlignment = HorizontalAlignment.Center

                AddStkTB(stk, "Post Season Name: ", 0, "F$--", "")
                Dim TB = GetTextBox(glSeasonW.ActualWidth / 5, False)
                TB.FontWeight = FontWeights.Normal
                TB.VerticalAlignment = VerticalAlignment.Center
                ' The name is registered so that CreatePlayoff and FinalisePlayoff can find this
                ' box with FindName; the month, day and year boxes below follow the same pattern.
                TB.Name = "tb_exname"
                TB.Text = "Post Season Name"
                TB.FontSize = GetFontSize(12, False)
                TB.HorizontalContentAlignment = HorizontalAlignment.Left
                RegisterName(TB.Name, TB)
                stk.Children.Add(TB)


                AddStkTB(stk, "Start Date: ", 0, "F$--", "")
                AddStkTB(stk, "M: ", 0, "F$--", "")
                TB = GetTextBox(glSeasonW.ActualWidth / 30, False)
                TB.FontWeight = FontWeights.Normal
                TB.VerticalAlignment = VerticalAlignment.Center
                TB.Name = "tb_exmonth"
                TB.HorizontalContentAlignment = HorizontalAlignment.Center
                ' Start-date boxes default to today's month, day and year.
                TB.Text = Now.Month
                TB.FontSize = GetFontSize(12, False)
                TB.HorizontalContentAlignment = HorizontalAlignment.Center
                RegisterName(TB.Name, TB)
                stk.Children.Add(TB)
                AddStkTB(stk, "D: ", 0, "F$--", "")
                TB = GetTextBox(glSeasonW.ActualWidth / 30, False)
                TB.FontWeight = FontWeights.Normal
                TB.VerticalAlignment = VerticalAlignment.Center
                TB.Name = "tb_exday"
                TB.Text = Now.Day
                TB.FontSize = GetFontSize(11, False)
                TB.HorizontalContentAlignment = HorizontalAlignment.Center
                TB.HorizontalContentAlignment = HorizontalAlignment.Center

                RegisterName(TB.Name, TB)
                stk.Children.Add(TB)
                AddStkTB(stk, "Y: ", 0, "F$--", "")
                TB = GetTextBox(glSeasonW.ActualWidth / 30, False)
                TB.FontWeight = FontWeights.Normal
                TB.VerticalAlignment = VerticalAlignment.Center
                TB.HorizontalContentAlignment = HorizontalAlignment.Center
                TB.Name = "tb_exyear"
                TB.Text = Now.Year
                TB.FontSize = GetFontSize(12, False)
                TB.HorizontalContentAlignment = HorizontalAlignment.Center
                RegisterName(TB.Name, TB)
                stk.Children.Add(TB)

                ErrorNo = 6
                ' Combo item 0 is "Single Team", and item n is glSeasons(n-1); PlayoffTeam and
                ' mYear depend on this offset.
                Dim cmb_Season As New ComboBox
                cmb_Season.Items.Clear()
                cmb_Season.FontSize = GetFontSize(11, False)
                cmb_Season.FontWeight = FontWeights.Bold
                cmb_Season.Margin = New Thickness(10, 0, 10, 0)
                cmb_Season.Height = Height
                cmb_Season.Width = glSeasonW.ActualWidth / 10
                Dim Box As New ComboBoxItem

                Box.Foreground = Brushes.Black
                Box.Content = "Single Team"
                cmb_Season.Items.Add(Box)
                Dim hidden As Integer = 0
                ErrorNo = 7
                Try
                    ' When no single teams are reported, item 0 is collapsed but remains in the
                    ' list, so the season offset still holds.
                    If fGetSingleTeamCount() = 0 Then
                        Box.Visibility = Visibility.Collapsed
                        hidden = 1
                    End If
                Catch
                    MsgBox("Single Team Error")
                End Try

                For i = 0 To glSeasons.Count - 1
                    Try
                        Box = New ComboBoxItem
                        Box.Foreground = Brushes.Black
                        Box.FontWeight = FontWeights.Normal
                        Box.Content = Trim(glSeasons(i))
                        Box.FontSize = GetFontSize(11, False)
                        Dim AppPath As String = glUserPath + "seasons\" + glSeasons(i) + "\draft.re4"
                        ' Seasons containing draft.re4 stay in the list but collapsed, which keeps
                        ' item indexes aligned with glSeasons.
                        If File.Exists(AppPath) Then
                            Box.Visibility = Visibility.Collapsed
                        End If
                        cmb_Season.Items.Add(Box)
                    Catch
                        MsgBox("Issue with " + glSeasons(i))
                    End Try
                Next

                ' The handler is attached before SelectedIndex is set, so the assignment below
                ' raises SelectionChanged and PlayoffTeam loads the first team list; the pick-list
                ' borders must already exist at that point.
                AddHandler cmb_Season.SelectionChanged, AddressOf PlayoffTeam

                ErrorNo = 8
                Try
                    ' With no single teams loaded, the first season becomes the default source;
                    ' otherwise single teams are the default.
                    If mST.Count - 1 < 1 Then
                        cmb_Season.SelectedIndex = 1
                        glData.Selected = "1"
                    Else
                        cmb_Season.SelectedIndex = 0
                        glData.Selected = "0"
                    End If
                Catch
                    cmb_Season.SelectedIndex = 0
                    glData.Selected = "0"
                End Try

                stkF.Children.Add(cmb_Season)
                ' The Save button is named "PO", and CheckSave toggles it by that name.
                stk.Children.Add(AddExButton(" Save ", "PO", 4, 0, 0, False, 0))
                .Children.Add(stkF)

                ErrorNo = 9
                ' Slot borders are all created before any are placed, and both team and seed are
                ' zeroed so no earlier bracket survives a rebuild.
                For i = 1 To 62
                    mSeedB(i) = New Border
                    mTeamB(i) = New Border
                    mTeam(i) = 0
                    mSeed(i) = 0
                Next

                ErrorNo = 10
                For i = 1 To 62
                    With mSeedB(i)
                        .BorderThickness = New Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Background = Brushes.Orange
                        .Margin = New Thickness(0, 0, 0, 0)
                        .SnapsToDevicePixels = True
                        .HorizontalAlignment = HorizontalAlignment.Stretch
                        .Height = HeightT

                        .VerticalAlignment = VerticalAlignment.Center
                        AddHandler .MouseDown, AddressOf OnSeed_Click
                        ' Round-1 seeds fall back to column 0. Later rounds centre each slot over
                        ' the pair feeding it: row = start + (k-1)·span, where span doubles each
                        ' round. For example, slot 50 is the 2nd of round 3, giving row (2·4)-3+1
                        ' = 6 with span 4, which covers the rows of slots 5–8.
                        Select Case i
                            Case 1 To 32 : Grid.SetRow(mSeedB(i), i + 1)
                            Case 33 To 48 : Grid.SetRow(mSeedB(i), ((i - 33) * 2) + 1 + 1) : Grid.SetRowSpan(mSeedB(i), 2) : Grid.SetColumn(mSeedB(i), 3)
                            Case 49 To 56 : Grid.SetRow(mSeedB(i), ((i - 48) * 4) - 3 + 1) : Grid.SetRowSpan(mSeedB(i), 4) : Grid.SetColumn(mSeedB(i), 6)
                            Case 57 To 60 : Grid.SetRow(mSeedB(i), ((i - 56) * 8) - 7 + 1) : Grid.SetRowSpan(mSeedB(i), 8) : Grid.SetColumn(mSeedB(i), 9)
                            Case 61 To 62 : Grid.SetRow(mSeedB(i), ((i - 60) * 16) - 15 + 1) : Grid.SetRowSpan(mSeedB(i), 16) : Grid.SetColumn(mSeedB(i), 12)
                        End Select
                        AddBorderTB(mSeedB(i))

                        SetBorderTB(mSeedB(i), Format(i), Colors.Black, Colors.Transparent)
                    End With

                    ErrorNo = 11
                    With mTeamB(i)
                        .BorderThickness = New Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Background = New Windows.Media.SolidColorBrush(glColours.Background)
                        .Margin = New Thickness(2, 0, 0, 0)
                        .SnapsToDevicePixels = True
                        .HorizontalAlignment = HorizontalAlignment.Stretch
                        .Height = HeightT

                        .VerticalAlignment = VerticalAlignment.Center
                        ' Same row formula as the seed cells, one column to the right.
                        Select Case i
                            Case 1 To 32 : Grid.SetRow(mTeamB(i), i + 1) : Grid.SetColumn(mTeamB(i), 1)
                            Case 33 To 48 : Grid.SetRow(mTeamB(i), ((i - 33) * 2) + 1 + 1) : Grid.SetRowSpan(mTeamB(i), 2) : Grid.SetColumn(mTeamB(i), 4)
                            Case 49 To 56 : Grid.SetRow(mTeamB(i), ((i - 48) * 4) - 3 + 1) : Grid.SetRowSpan(mTeamB(i), 4) : Grid.SetColumn(mTeamB(i), 7)
                            Case 57 To 60 : Grid.SetRow(mTeamB(i), ((i - 56) * 8) - 7 + 1) : Grid.SetRowSpan(mTeamB(i), 8) : Grid.SetColumn(mTeamB(i), 10)
                            Case 61 To 62 : Grid.SetRow(mTeamB(i), ((i - 60) * 16) - 15 + 1) : Grid.SetRowSpan(mTeamB(i), 16) : Grid.SetColumn(mTeamB(i), 13)
                        End Select

                        ' Only the team cell is tagged here; seed tags are first set by
                        ' ShowBracketTeams.
                        .Tag = Format(i)

                        AddHandler .MouseDown, AddressOf OnTeam_Click
                        AddBorderTB(mTeamB(i))
                        SetBorderTB(mTeamB(i), "", Colors.Black, Colors.Transparent)
                    End With

                    .Children.Add(mTeamB(i))
                    .Children.Add(mSeedB(i))

                    ErrorNo = 12
                Next i

                ' Series i is placed through i + 32 so the Select reuses slot-number ranges:
                ' series 1–16 go to column 2, 17–24 to 5, 25–28 to 8, 29–30 to 11, and series 31
                ' (63) spans rows 2–33 in column 14.
                For i = 1 To 31
                    mSchedB(i) = New Border
                    ErrorNo = 13
                    With mSchedB(i)
                        .BorderThickness = New Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Background = Brushes.White
                        .Margin = New Thickness(5, 0, 5, 0)
                        .SnapsToDevicePixels = True
                        .HorizontalAlignment = HorizontalAlignment.Stretch
                        .Height = HeightT
                        .VerticalAlignment = VerticalAlignment.Center
                        Select Case i + 32
                            ' Round-1 series i sits at row 2(i-1)+2 with span 2, level with slots
                            ' 2i-1 and 2i.
                            Case 33 To 48 : Grid.SetRow(mSchedB(i), ((i - 1) * 2) + 1 + 1) : Grid.SetRowSpan(mSchedB(i), 2) : Grid.SetColumn(mSchedB(i), 2)
                            Case 49 To 56 : Grid.SetRow(mSchedB(i), ((i - 16) * 4) - 3 + 1) : Grid.SetRowSpan(mSchedB(i), 4) : Grid.SetColumn(mSchedB(i), 5)
                            Case 57 To 60 : Grid.SetRow(mSchedB(i), ((i - 24) * 8) - 7 + 1) : Grid.SetRowSpan(mSchedB(i), 8) : Grid.SetColumn(mSchedB(i), 8)
                            Case 61 To 62 : Grid.SetRow(mSchedB(i), ((i - 28) * 16) - 15 + 1) : Grid.SetRowSpan(mSchedB(i), 16) : Grid.SetColumn(mSchedB(i), 11)
                            Case 63 : Grid.SetRow(mSchedB(i), 2) : Grid.SetRowSpan(mSchedB(i), 32) : Grid.SetColumn(mSchedB(i), 14)

                        End Select
                        AddBorderTextBox(mSchedB(i))
                        ' The placeholder text is replaced by SetDefaults through SetRoundDates.
                        SetBorderTextBox(mSchedB(i), "HH-AA-HH-A", Colors.Black, Colors.Transparent)
                    End With
                    .Children.Add(mSchedB(i))
                Next i

                ErrorNo = 14
                ' Each round header is a horizontal panel holding rest days, round name and series
                ' length, placed in row 1 above that round's three columns.
                For i = 1 To 5
                    Dim roundPanel = New StackPanel()
                    roundPanel.Orientation = Orientation.Horizontal
                    roundPanel.Margin = New Thickness(1)
                    Grid.SetRow(roundPanel, 1)
                    Grid.SetColumnSpan(roundPanel, 4)
                    Grid.SetColumn(roundPanel, (i - 1) * 3)
                    .Children.Add(roundPanel)

                    mDayB(i) = New Border
                    mSeriesLB(i) = New Border
                    mRoundNT(i) = New Border

                    With mRoundNT(i)
                        .Width = glSeasonW.ActualWidth / 6 / 7 * 4.8
                        .BorderThickness = New Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Background = Brushes.White
                        .Margin = New Thickness(0, 0, 2, 0)
                        .SnapsToDevicePixels = True
                        .HorizontalAlignment = HorizontalAlignment.Stretch
                        .Height = HeightT
                        .Tag = Format(i)

                    End With

                    roundPanel.Children.Add(mDayB(i))
                    roundPanel.Children.Add(mRoundNT(i))
                    roundPanel.Children.Add(mSeriesLB(i))
                    ' Round names use an editable TextBox child, while the day and length cells
                    ' use read-only TextBlocks; the two setter helpers must match these child
                    ' types.
                    AddBorderTextBox(mRoundNT(i))
                    SetBorderTextBox(mRoundNT(i), "", Colors.Black, Colors.Transparent)


                    With mDayB(i)
                        .Width = glSeasonW.ActualWidth / 45
                        .BorderThickness = New Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Background = Brushes.LightGreen
                        .Margin = New Thickness(0, 0, 2, 0)
                        .SnapsToDevicePixels = True
                        .HorizontalAlignment = HorizontalAlignment.Stretch
                        .Tag = Format(i)
                        .Height = HeightT
                        AddHandler .MouseDown, AddressOf OnDayNo_Click

                    End With
                    AddBorderTB(mDayB(i))
                    SetBorderTB(mDayB(i), "2", Colors.Black, Colors.Transparent)

                    With mSeriesLB(i)
                        .Width = glSeasonW.ActualWidth / 45
                        .BorderThickness = New Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Background = Brushes.White
                        .Margin = New Thickness(2, 0, 2, 0)
                        .SnapsToDevicePixels = True
                        .HorizontalAlignment = HorizontalAlignment.Stretch
                        .Height = HeightT

                        .Tag = Format(i)

                        AddHandler .MouseDown, AddressOf OnGameNo_Click
                    End With
                    AddBorderTB(mSeriesLB(i))
                    SetBorderTB(mSeriesLB(i), "5", Colors.Black, Colors.Transparent)
                Next

            End With

        Catch
            MsgBox("Error No " + CStr(ErrorNo))
        End Try
    End Sub
    ''' <summary>
    ''' Left click shortens round Index's series by two games and right click lengthens it by two;
    ''' starting from odd defaults, the length stays in 1, 3, 5, 7, 9.
    ''' </summary>
    Public Sub OnGameNo_Click(sender As Object, e As MouseEventArgs)
        Dim Index As Integer = Val(CType(sender, FrameworkElement).Tag)
        Dim RightHand = e.RightButton = MouseButtonState.Pressed

        Dim T As Integer = mRoundG(Index)
        If RightHand = True Then
            mRoundG(Index) += 2
        Else
            mRoundG(Index) -= 2
        End If
        ' Clamping can leave the value unchanged; for example, 9 right-clicked gives 11, clamped
        ' back to 9, so the check below skips the redraw.
        If mRoundG(Index) < 1 Then mRoundG(Index) = 1
        If mRoundG(Index) > 9 Then mRoundG(Index) = 9

        If mRoundG(Index) <> T Then
            SetBorderTB(mSeriesLB(Index), Format(mRoundG(Index)), Colors.Black, Colors.Transparent)
            ' A real change rewrites every schedule string in that round to the template for the
            ' new length.
            SetRoundDates(Index)
        End If

    End Sub
    ''' <summary>
    ''' Placed teams carry an empty tag, which Val reads as 0, so they cannot be picked twice.
    ''' </summary>
    Public Sub OnTeamList_Click(sender As Object, e As MouseEventArgs)
        Dim Index As Integer = Val(CType(sender, FrameworkElement).Tag)
        If Index = 0 Then Exit Sub
        mThisTeam = Index
        ShowPlayoffTeams()
    End Sub
    ''' <summary>
    ''' Picks a seed to be applied by the next seed-cell click; ShowPlayoffSeeds highlights it.
    ''' </summary>
    Public Sub OnSeedList_Click(sender As Object, e As MouseEventArgs)
        Dim Index As Integer = Val(CType(sender, FrameworkElement).Tag)
        mThisSeed = Index
        ShowPlayoffSeeds()
    End Sub
    ''' <summary>
    ''' Adjusts rest days for a round: left click subtracts one, right click adds one, with a floor
    ''' of 0 and no ceiling. FinalisePlayoff copies the value into glPlayoff.RestDays, and the
    ''' schedule built in this module does not read it.
    ''' </summary>
    Public Sub OnDayNo_Click(sender As Object, e As MouseEventArgs)
        Dim Index As Integer = Val(CType(sender, FrameworkElement).Tag)

        Dim RightHand = e.RightButton = MouseButtonState.Pressed

        If RightHand = True Then
            mDays(Index) += 1
        Else
            mDays(Index) -= 1
        End If
        If mDays(Index) < 0 Then mDays(Index) = 0
        SetBorderTB(mDayB(Index), Format(mDays(Index)), Colors.Black, Colors.Transparent)
    End Sub
    ''' <summary>
    ''' Places the pending team into the clicked slot; with no pending team, the click empties the
    ''' slot and its seed.
    ''' </summary>
    Public Sub OnTeam_Click(sender As Object, e As MouseEventArgs)
        Dim Index As Integer = Val(CType(sender, FrameworkElement).Tag)
        ' Disabled slots have tag "0" from ShowBracketTeams, so clicks on them are ignored.
        If Index = 0 Then Exit Sub

        If mThisTeam > 0 Then
            mTeam(Index) = mThisTeam
            ' Records the current source combo index, which ShowPlayoffTeams compares to grey out
            ' teams from the same source, and which FinalisePlayoff uses to pick the import path.
            mYear(Index) = Val(glData.Selected)
            mTeamN(Index) = fGetNameTShort(mThisTeam, True)
            ' Colours come from glTeamsDB for the current source, so this must run while that list
            ' is still loaded.
            Dim ColBack As Long = glTeamsDB(mThisTeam).BackColour(0)
            mteamBC(Index) = Color.FromRgb(fRGB_R(ColBack), fRGB_G(ColBack), fRGB_B(ColBack))
            ColBack = glTeamsDB(mThisTeam).ForeColour(0)
            mTeamFC(Index) = Color.FromRgb(fRGB_R(ColBack), fRGB_G(ColBack), fRGB_B(ColBack))
        Else
            mTeam(Index) = 0
            mSeed(Index) = 0
        End If
        ' The pick is used up whether or not a team was placed; choosing the same slot again needs
        ' a new pick.
        mThisTeam = 0

        ShowBracketTeams()

    End Sub
    ''' <summary>
    ''' Applies the pending seed to a slot, or clears it if none is pending; empty slots take no
    ''' seed. Nothing stops two slots from getting the same seed.
    ''' </summary>
    Public Sub OnSeed_Click(sender As Object, e As MouseEventArgs)
        Dim Index As Integer = Val(CType(sender, FrameworkElement).Tag)
        If Index = 0 Then Exit Sub
        If mTeam(Index) = 0 Then Exit Sub
        If mThisSeed > 0 Then
            mSeed(Index) = mThisSeed
        Else
            mSeed(Index) = 0
        End If

        mThisSeed = 0
        ShowPlayoffSeeds()
        ShowBracketTeams()
    End Sub
    ''' <summary>
    ''' Recomputes enabled slots from scratch and then redraws the bracket, the schedule boxes, the
    ''' team list and the Save button. Each slot edit ends here, so the order of the calls below
    ''' matters.
    ''' </summary>
    Public Sub ShowBracketTeams()
        For j As Integer = 1 To 62
            mEnabled(j) = True
        Next
        ' Every occupied slot's mES line is split into two-character numbers, and each is
        ' disabled. For example, a line "3334" would disable slots 33 and 34. An odd length drops
        ' the final character because the loop stops at the whole part of Len/2.
        For j As Integer = 1 To 62
            If mTeam(j) > 0 Then
                Dim mes As Double = Len(Create_Playoff.mES(j)) / 2
                For t As Double = 1 To mes
                    mEnabled(Val(Mid(Create_Playoff.mES(j), 1 + ((t - 1) * 2), 2))) = False
                Next
            End If
        Next

        ' Enabled slots get their tag back and show the team name on white or the empty colour;
        ' disabled slots get tag "0", a dark red fill and a blank cell.
        For i As Integer = 1 To 62
            With mTeamB(i)
                If mEnabled(i) = True Then
                    .Tag = Format(i)
                    If mTeam(i) > 0 Then
                        .Background = Brushes.White
                        SetBorderTB(mTeamB(i), mTeamN(i), Colors.Black, Colors.Transparent)
                    Else
                        .Background = New Windows.Media.SolidColorBrush(glColours.Background)
                        SetBorderTB(mTeamB(i), "", Colors.Black, Colors.Transparent)
                    End If
                Else
                    .Tag = "0"
                    .Background = Brushes.DarkRed
                    SetBorderTB(mTeamB(i), "", Colors.Black, Colors.Transparent)
                End If

            End With
            With mSeedB(i)
                If mEnabled(i) = True Then
                    .Visibility = Visibility.Visible
                    .Tag = Format(i)
                    .Background = Brushes.Orange
                    If mSeed(i) > 0 Then
                        SetBorderTB(mSeedB(i), Format(mSeed(i)), Colors.Black, Colors.Transparent)
                    Else
                        SetBorderTB(mSeedB(i), "-", Colors.Black, Colors.Transparent)
                    End If
                Else
                    ' Disabled seed cells are hidden but keep their layout space.
                    .Visibility = Visibility.Hidden
                    .Tag = "0"
                    .Background = Brushes.DarkRed
                    SetBorderTB(mSeedB(i), "", Colors.Black, Colors.Transparent)
                End If

            End With
        Next

        ' Series i stays visible while either of its slots 2i-1 or 2i is enabled.
        For i As Integer = 1 To 31
            If mEnabled(i * 2 - 1) Or mEnabled(i * 2) Then
                mSchedB(i).Visibility = Visibility.Visible
            Else
                mSchedB(i).Visibility = Visibility.Hidden

            End If
        Next

        ShowPlayoffTeams()
        CheckSave()
    End Sub
    ''' <summary>
    ''' Save is offered only when every enabled slot holds a team and every schedule string passes
    ''' fCheckGames.
    ''' </summary>
    Public Sub CheckSave()
        Dim Save As Boolean = True

        For i As Integer = 1 To 62
            If mEnabled(i) = True And mTeam(i) = 0 Then
                Save = False
            End If
        Next

        If Save And fCheckGames() = True Then
            glSeasonW.FindName("PO").visibility = Visibility.Visible

        Else
            glSeasonW.FindName("PO").visibility = Visibility.Hidden

        End If
    End Sub
    ''' <summary>
    ''' Checks all 31 schedule strings, including those of hidden series, and colours each one red
    ''' or black; it returns False if any fails.
    ''' </summary>
    Public Function fCheckGames() As Boolean
        Dim retval As Boolean = True
        For j As Integer = 1 To 31
            Dim r As Boolean = True
            Dim H As Integer = 0
            Dim A As Integer = 0
            Dim GG As Integer = 0

            Dim TB As TextBox = mSchedB(j).Child
            ' Counts H and A as games and "-" as gaps, ignoring case; any other character makes
            ' H+A+GG fall short of the length and fails the string.
            For i As Integer = 1 To Len(TB.Text)
                If LCase(Mid(TB.Text, i, 1)) = "h" Then H += 1
                If LCase(Mid(TB.Text, i, 1)) = "a" Then A += 1
                If LCase(Mid(TB.Text, i, 1)) = "-" Then GG += 1
            Next
            ' Total games must equal the round's series length. For example, "HH-AA-H" in a
            ' best-of-5 round has 3 H and 2 A = 5 and passes, while "HH-AA" totals 4 and fails.
            Select Case j
                Case 1 To 16 : If H + A <> mRoundG(1) Then r = False
                Case 17 To 24 : If H + A <> mRoundG(2) Then r = False
                Case 25 To 28 : If H + A <> mRoundG(3) Then r = False
                Case 29 To 30 : If H + A <> mRoundG(4) Then r = False
                Case 31 : If H + A <> mRoundG(5) Then r = False
            End Select
            If H + A + GG <> Len(TB.Text) Then r = False
            If r = False Then
                TB.Foreground = Brushes.Red
                retval = False
            Else
                TB.Foreground = Brushes.Black
            End If
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Writes the default home/away pattern for the round's series length into every series of that
    ''' round; "-" marks a gap day. Any length outside 1, 3, 5, 7, 9 writes an empty string.
    ''' </summary>
    Public Sub SetRoundDates(Round As Integer)
        Dim Day As String = ""
        Select Case mRoundG(Round)
            Case 1 : Day = "H"
            Case 3 : Day = "A-HH"
            Case 5 : Day = "HH-AA-H"
            Case 7 : Day = "HH-AAA-HH"
            Case 9 : Day = "AA-HH-AA-HHH"
        End Select
        ' Series ranges per round match fCheckGames: 1–16, 17–24, 25–28, 29–30 and 31.
        Select Case Round
            Case 1 : For i = 1 To 16 : SetBorderTextBox(mSchedB(i), Day, Colors.Black, Colors.Transparent) : Next
            Case 2 : For i = 17 To 24 : SetBorderTextBox(mSchedB(i), Day, Colors.Black, Colors.Transparent) : Next
            Case 3 : For i = 25 To 28 : SetBorderTextBox(mSchedB(i), Day, Colors.Black, Colors.Transparent) : Next
            Case 4 : For i = 29 To 30 : SetBorderTextBox(mSchedB(i), Day, Colors.Black, Colors.Transparent) : Next
            Case 5 : For i = 31 To 31 : SetBorderTextBox(mSchedB(i), Day, Colors.Black, Colors.Transparent) : Next
        End Select
    End Sub
    ''' <summary>
    ''' The border's child must be a TextBlock added by AddBorderTB; both colours are applied as new
    ''' solid brushes.
    ''' </summary>
    Public Sub SetBorderTB(B As Border, Text As String, fColor As Color, bColor As Color)
        With CType(B.Child, TextBlock)
            .Text = Text
            .Foreground = New Windows.Media.SolidColorBrush(fColor)
            .Background = New Windows.Media.SolidColorBrush(bColor)
        End With
    End Sub
    ''' <summary>
    ''' The TextBox counterpart of SetBorderTB, for borders prepared with AddBorderTextBox.
    ''' </summary>
    Public Sub SetBorderTextBox(B As Border, Text As String, fColor As Color, bColor As Color)
        With CType(B.Child, TextBox)
            .Text = Text
            .Foreground = New Windows.Media.SolidColorBrush(fColor)
            .Background = New Windows.Media.SolidColorBrush(bColor)
        End With
    End Sub

    ''' <summary>
    ''' Redraws the team pick list for the current source: placed teams are grey and untagged, the
    ''' pending pick is yellow, and the rest use their own colours.
    ''' </summary>
    Public Sub ShowPlayoffTeams()
        Dim Show As Boolean
        ' glTeamsDB index 0 is a placeholder, so Count - 1 is the number of real teams; only the
        ' first 32 fit in the list.
        Dim HiddenTeams As Integer = glTeamsDB.Count - 1
        If HiddenTeams > 32 Then HiddenTeams = 32

        For t = 1 To HiddenTeams
            Show = True
            ' A team counts as placed only if some slot holds the same team number from the same
            ' source; the same number from another source does not grey it out.
            For l = 1 To 62
                If mTeam(l) = t And mYear(l) = Val(glData.Selected) Then
                    Show = False
                    Exit For
                End If
            Next
            If Show = True Then
                If mThisTeam = t Then
                    SetBorderTB(mTeamListB(t), fGetNameTShort(t, True), Colors.Black, Colors.Transparent)
                    mTeamListB(t).Tag = Format(t)
                    mTeamListB(t).Background = Brushes.Yellow
                Else
                    Dim ColBack As Long = glTeamsDB(t).ForeColour(0)
                    SetBorderTB(mTeamListB(t), fGetNameTShort(t, True), Color.FromRgb(fRGB_R(ColBack), fRGB_G(ColBack), fRGB_B(ColBack)), Colors.Transparent)
                    ColBack = glTeamsDB(t).BackColour(0)
                    mTeamListB(t).Tag = Format(t)
                    mTeamListB(t).Background = New Windows.Media.SolidColorBrush(Color.FromRgb(fRGB_R(ColBack), fRGB_G(ColBack), fRGB_B(ColBack)))
                End If
            Else
                SetBorderTB(mTeamListB(t), fGetNameTShort(t, True), Colors.Gray, Colors.Transparent)
                mTeamListB(t).Tag = ""
                mTeamListB(t).Background = Brushes.White
            End If
            mTeamListB(t).Visibility = Visibility.Visible
        Next

        ' Hides list rows with no team. For example, 20 teams gives Count 21, so rows 21–32 are
        ' hidden; above 32 teams the loop does not run.
        For t = glTeamsDB.Count To 32
            mTeamListB(t).Visibility = Visibility.Hidden
        Next
    End Sub
    ''' <summary>
    ''' Highlights only the pending seed, or none when mThisSeed is 0.
    ''' </summary>
    Public Sub ShowPlayoffSeeds()
        For t = 1 To 32
            If mThisSeed = t Then
                mSeedListB(t).Background = Brushes.Yellow
            Else
                mSeedListB(t).Background = Brushes.White
            End If
        Next
    End Sub
    ''' <summary>
    ''' Gives a border an editable, left-aligned TextBox child with a translucent selection colour;
    ''' SetBorderTextBox and fCheckGames rely on this child.
    ''' </summary>
    Public Sub AddBorderTextBox(Border As Border)
        Dim Ntb As New TextBox
        Border.Child = Ntb
        Ntb.FontSize = GetFontSize(10, False)
        Ntb.TextAlignment = TextAlignment.Left
        Ntb.Foreground = Brushes.Black
        Ntb.SelectionBrush = New Windows.Media.SolidColorBrush(glColours.Background)
        Ntb.SelectionOpacity = 0.25
    End Sub
    ''' <summary>
    ''' Gives a border a centred TextBlock child for display-only values; SetBorderTB relies on this
    ''' child.
    ''' </summary>
    Public Sub AddBorderTB(Border As Border)
        Dim Ntb As New TextBlock
        Border.Child = Ntb
        Ntb.FontSize = GetFontSize(10, False)
        Ntb.TextAlignment = TextAlignment.Center
        Ntb.Foreground = Brushes.Black
    End Sub
    ''' <summary>
    ''' Reloads glTeamsDB whenever the source changes, then refreshes the team list.
    ''' </summary>
    Private Sub PlayoffTeam(sender As Object, e As SelectionChangedEventArgs)
        glData.Selected = Format(sender.selectedindex)
        ' The string index is compared as a number, so "0" selects the single teams and rebuilds
        ' glTeamsDB with a placeholder first, keeping indexes aligned with mST.
        If glData.Selected = 0 Then
            glTeamsDB.Clear()
            glTeamsDB.Add(New c_TeamsDB)
            ' Add the single teams
            For i = 1 To mST.Count - 1
                glTeamsDB.Add(mST(i).Team)
            Next
        Else

            ' Combo item n maps to glSeasons(n-1) because item 0 is the single-team entry.
            LSBinary(glTeamsDB, glUserPath + "seasons\" + glSeasons(sender.selectedindex - 1) + "\Teams.re4", True)
        End If
        ShowPlayoffTeams()
    End Sub
    ''' <summary>
    ''' Rebuilds the source combo found under the name "cmb_Season" with the same item rules as
    ''' SetPlayoffGrids, and resets the selection marker to "0".
    ''' </summary>
    Public Sub SetPlayoffCombos()
        Dim cmb_Season As ComboBox = glSeasonW.FindName("cmb_Season")
        cmb_Season.Items.Clear()
        Dim Box As New ComboBoxItem

        Box.Foreground = Brushes.Black
        Box.Content = "Single Team"
        cmb_Season.SelectedIndex = 0
        If mST.Count - 1 < 1 Then
            Box.Visibility = Visibility.Collapsed
            cmb_Season.SelectedIndex = 1
        End If
        cmb_Season.Items.Add(Box)

        For i = 0 To glSeasons.Count - 1
            Box = New ComboBoxItem
            Box.Foreground = Brushes.Black
            Box.Content = Trim(glSeasons(i))
            Dim AppPath As String = glUserPath + "seasons\" + glSeasons(i) + "\draft.re4"
            If File.Exists(AppPath) Then
                Box.Visibility = Visibility.Collapsed
            End If
            cmb_Season.Items.Add(Box)
        Next i
        glData.Selected = "0"
    End Sub
    ''' <summary>
    ''' First step of creating the playoff. An invalid name or date turns the affected boxes red and
    ''' stops; otherwise season globals are reset and set up as a playoff, and the main menu is
    ''' shown.
    ''' </summary>
    Public Sub CreatePlayoff()
        If fNameOK(glSeasonW.FindName("tb_exname").text) = False Then
            With glSeasonW.FindName("tb_exname")
                .background = Brushes.Red
                .foreground = Brushes.White
            End With
        ElseIf fDateOK(Val(glSeasonW.FindName("tb_exday").text), Val(glSeasonW.FindName("tb_exmonth").text), Val(glSeasonW.FindName("tb_exyear").text)) = False Then
            With glSeasonW.FindName("tb_exday")
                .background = Brushes.Red
                .foreground = Brushes.White
            End With
            With glSeasonW.FindName("tb_exmonth")
                .background = Brushes.Red
                .foreground = Brushes.White
            End With
            With glSeasonW.FindName("tb_exyear")
                .background = Brushes.Red
                .foreground = Brushes.White
            End With
            RooMessage("Cannot Create Season", "Invalid Date", False)
        Else
            ' Season state is cleared before default options are loaded, and the overrides below
            ' are applied on top of them.
            ClearSeason()
            glSeasonOptions = fLoadDefaultOptions()
            glSeasonOptions.Trades = 2
            glSeasonOptions.SaveRules = 1
            glSeasonOptions.PlayoffFix = True
            ' The season name typed by the user becomes glYear, which FinalisePlayoff uses to
            ' create the season directories.
            glYear = glSeasonW.FindName("tb_exname").text
            glMiscDB.Playoff = True
            glData.OptionNo = 1
            ShowMainScreenMenu(2)
        End If

    End Sub

    ''' <summary>
    ''' Turns the bracket held in the module arrays into season data: one conference and division, a
    ''' team per filled enabled slot, a schedule for the first active round, then sorting, IDs and
    ''' season setup.
    ''' </summary>
    Public Sub FinalisePlayoff()
        glData.InputTB.Text = "Creating Directories"
        System_Threading.DoEvents()
        SetSeasonDirs(glYear)
        ' Each list is refilled with a placeholder at index 0 where the code uses 1-based indexes;
        ' the single conference and division are both index 1.
        glConfDB.Clear()
        glConfDB.Add(New c_ConfDB)
        glConfDB.Add(New c_ConfDB)

        glConfDB(1).Name = "Playoff"
        glConfDB(1).sName = "Pl"
        glDivDB.Clear()
        glDivDB.Add(New c_DivDB)
        glDivDB.Add(New c_DivDB)

        glDivDB(1).Name = "Playoff"
        glDivDB(1).sName = "Pl"
        glDivDB(1).Conf = 1
        glTeamsDB.Clear()
        glTeamsDB.Add(New c_TeamsDB)
        glBattersDB.Clear()
        glBattersDB.Add(New c_BattersDB)
        glPitchersDB.Clear()
        glPitchersDB.Add(New c_PitchersDB)
        glScheduleDB.Clear()
        glScheduleDB.Add(New c_ScheduleDB)
        glODRDB.Clear()
        glRLUDB.Clear()
        glTradesDB.Clear()
        glTransactionsDB.Clear()
        glBatCardsDB.Clear()
        glPitchCardsDB.Clear()

        glPlayoff.Day = Val(glSeasonW.FindName("tb_exday").text)
        glPlayoff.Month = Val(glSeasonW.FindName("tb_exmonth").text)
        glPlayoff.Year = Val(glSeasonW.FindName("tb_exyear").text)

        Dim TeamCount As Integer = 0
        glData.InputTB.Text = "Importing Teams"
        System_Threading.DoEvents()

        ' Teams are numbered 1, 2, … in slot order, counting only slots that are both filled and
        ' enabled. POTeams maps slot to team number, while Seed is indexed by team number.
        For t = 1 To 62
            If mTeam(t) > 0 And mEnabled(t) Then
                ' The first qualifying slot sets the starting round; for example, if slot 33 is
                ' the lowest filled enabled slot, play starts in round 2. This relies on
                ' StartRound being 0 on entry.
                If glPlayoff.StartRound = 0 Then
                    Select Case t
                        Case 1 To 32 : glPlayoff.StartRound = 1
                        Case 33 To 48 : glPlayoff.StartRound = 2
                        Case 49 To 56 : glPlayoff.StartRound = 3
                        Case 57 To 60 : glPlayoff.StartRound = 4
                        Case 61 To 62 : glPlayoff.StartRound = 5
                    End Select
                End If
                TeamCount += 1
                glPlayoff.Seed(TeamCount) = mSeed(t)
                glPlayoff.POTeams(t) = TeamCount
                glPlayoff.POTeamsOriginal(t) = TeamCount

                ' mYear 0 means a single team; otherwise, mYear - 1 is the glSeasons index the
                ' team was picked from.
                If mYear(t) = 0 Then
                    AddSingleTeamtoSeason(mTeam(t))
                Else
                    AddTeamtoSeason(glSeasons(mYear(t) - 1), mTeam(t))
                End If
                ' Each add call must append exactly one team, so that glTeamsDB(TeamCount) is the
                ' team just imported.
                glTeamsDB(TeamCount).Conf = 1
                glTeamsDB(TeamCount).Div = 1
            End If
        Next

        ' Schedule strings and round settings are copied for every series and round, not just the
        ' starting one.
        For i = 1 To 31
            Dim TB As TextBox = mSchedB(i).Child
            glPlayoff.GameString(i) = Trim(TB.Text)
        Next

        For i = 1 To 5
            Dim TB As TextBox = mRoundNT(i).Child
            glPlayoff.Round(i) = Trim(TB.Text)
            glPlayoff.RestDays(i) = mDays(i)
            glPlayoff.SeriesLength(i) = mRoundG(i)
        Next
        Dim Start As Integer = 0
        Dim Finish As Integer = 0
        glData.InputTB.Text = "Creating Schedule"
        System_Threading.DoEvents()
        ' Only the starting round is scheduled here; its slot range decides which pairs are read.
        Select Case glPlayoff.StartRound
            Case 1 : Start = 1 : Finish = 32
            Case 2 : Start = 33 : Finish = 48
            Case 3 : Start = 49 : Finish = 56
            Case 4 : Start = 57 : Finish = 60
            Case 5 : Start = 61 : Finish = 62
        End Select

        Dim Gno As Integer = 0
        ' Slots are read in pairs (g, g+1). A pair is scheduled only if both slots were given team
        ' numbers above.
        For g = Start To Finish Step 2
            Dim t1 As Integer = glPlayoff.POTeams(g)
            Dim t2 As Integer = glPlayoff.POTeams(g + 1)

            If t1 > 0 And t2 > 0 Then
                ' Each series restarts at the playoff start date, so all series in the round run
                ' in parallel.
                glData.Day = glPlayoff.Day
                glData.Month = glPlayoff.Month
                glData.Year = glPlayoff.Year
                ' Slot g maps to series (g+1)/2 rounded down; for example, slot 33 maps to series
                ' 17.
                Dim series As Integer = Int((g + 1) / 2)

                For i = 1 To Len(Trim(glPlayoff.GameString(series)))
                    Select Case LCase(Mid(glPlayoff.GameString(series), i, 1))
                        ' "h" stores the pair's first team in Team(0), and "a" swaps the two.
                        ' Every character, including "-", advances glData's date once. For
                        ' example, "HH-AA-H" puts games on date steps 0, 1, 3, 4 and 6.
                        Case "h"

                            Gno += 1
                            glScheduleDB.Add(New c_ScheduleDB)
                            With glScheduleDB(Gno)
                                .Team(0) = t1
                                .Team(1) = t2
                                .Day = glData.Day
                                .Month = glData.Month
                                .Year = glData.Year
                                .Game_No = Gno
                                .Round = glPlayoff.StartRound
                            End With
                            DatePlus()
                        Case "a"

                            Gno += 1
                            glScheduleDB.Add(New c_ScheduleDB)
                            With glScheduleDB(Gno)
                                .Team(0) = t2
                                .Team(1) = t1
                                .Day = glData.Day
                                .Month = glData.Month
                                .Year = glData.Year
                                .Game_No = Gno
                                .Round = glPlayoff.StartRound
                            End With
                            DatePlus()
                        Case "-"
                            DatePlus()
                    End Select
                Next
            End If
        Next
        ' Checks whether the imported batters come from both sides of the code's year cut-off;
        ' fielding is adjusted only in that mixed case.
        Dim Add100 As Boolean = False
        Dim Add80 As Boolean = False
        For i = 1 To glBattersDB.Count - 1

            If glBattersDB(i).Year > 1923 Then
                Add100 = True
            Else
                Add80 = True
            End If
        Next
        If Add100 = True And Add80 = True Then
            Dim Digit1, Digit2 As Integer

            For i = 1 To glBattersDB.Count - 1
                If glBattersDB(i).Year <= 1923 Then
                    For j = 1 To 9
                        If glBattersDB(i).Fielding(j).FError > 0 Then
                            ' For players at or before the cut-off, the tens digit of FError rises
                            ' by 2, capped at 6, and the units digit is kept. For example, 35
                            ' becomes 55 and 52 becomes 62; a value of 0 is left alone.
                            Digit1 = Int(glBattersDB(i).Fielding(j).FError / 10)
                            Digit2 = glBattersDB(i).Fielding(j).FError - (Digit1 * 10)
                            Digit1 += 2
                            If Digit1 > 6 Then Digit1 = 6
                            glBattersDB(i).Fielding(j).FError = (Digit1 * 10) + Digit2
                        End If
                    Next
                End If
            Next
            For i = 1 To glPitchersDB.Count - 1
                If glPitchersDB(i).Year <= 1923 Then
                    If glPitchersDB(i).Fielding.FError > 0 Then
                        Digit1 = Int(glPitchersDB(i).Fielding.FError / 10)
                        Digit2 = glPitchersDB(i).Fielding.FError - (Digit1 * 10)
                        Digit1 += 2
                        If Digit1 > 6 Then Digit1 = 6
                        glPitchersDB(i).Fielding.FError = (Digit1 * 10) + Digit2
                    End If
                End If
            Next
        End If

        ' The new playoff becomes the user's last season, and the schedule is sorted by date
        ' before IDs are assigned and season setup runs.
        glUserOptions.LastSeason = Trim(glYear)
        SaveUserOptions()
        SortSchedule()
        glData.InputTB.Text = "Creating Unique IDs"
        System_Threading.DoEvents()

        SetUID()

        CrossEra()

        SetNewSeasonStuff()
        ResetSeason(False)
    End Sub
    ''' <summary>
    ''' Bubble-sorts games by year, month and day, from the first entry in the last entry's round to
    ''' the end. Equal dates are never swapped, so same-day games keep their series order.
    ''' </summary>
    Public Sub SortSchedule()
        Dim i As Integer
        Dim StartIndex As Integer
        ' All games created by FinalisePlayoff share StartRound, so the sort normally starts at
        ' index 1. Entries before the first game of the last entry's round are left where they
        ' are.
        Dim lastG As Integer = glScheduleDB(glScheduleDB.Count - 1).Round
        Dim noSwitch As Boolean
        Dim Switch As Boolean
        For i = 1 To glScheduleDB.Count - 1
            If glScheduleDB(i).Round = lastG Then
                StartIndex = i
                Exit For
            End If
        Next
        ' Passes repeat until one completes with no swap.
        Do
            noSwitch = True
            For i = StartIndex To glScheduleDB.Count - 1 - 1
                Switch = False

                If glScheduleDB(i).Year > glScheduleDB(i + 1).Year Then
                    Switch = True
                ElseIf glScheduleDB(i).Year = glScheduleDB(i + 1).Year Then
                    If glScheduleDB(i).Month > glScheduleDB(i + 1).Month Then
                        Switch = True
                    ElseIf glScheduleDB(i).Month = glScheduleDB(i + 1).Month Then
                        If glScheduleDB(i).Day > glScheduleDB(i + 1).Day Then
                            Switch = True
                        End If
                    End If
                End If

                If Switch = True Then
                    Dim temp As c_ScheduleDB
                    temp = glScheduleDB(i)
                    glScheduleDB(i) = glScheduleDB(i + 1)
                    glScheduleDB(i + 1) = temp
                    noSwitch = False
                End If
            Next
        Loop Until noSwitch = True

    End Sub
    ''' <summary>
    ''' The same date bubble sort over the whole schedule from index 1, leaving the placeholder at
    ''' index 0 in place.
    ''' </summary>
    Public Sub SortScheduleRegular()
        Dim i As Integer
        Dim noSwitch As Boolean
        Dim Switch As Boolean
        Do
            noSwitch = True
            For i = 1 To glScheduleDB.Count - 1 - 1
                Switch = False

                If glScheduleDB(i).Year > glScheduleDB(i + 1).Year Then
                    Switch = True
                ElseIf glScheduleDB(i).Year = glScheduleDB(i + 1).Year Then
                    If glScheduleDB(i).Month > glScheduleDB(i + 1).Month Then
                        Switch = True
                    ElseIf glScheduleDB(i).Month = glScheduleDB(i + 1).Month Then
                        If glScheduleDB(i).Day > glScheduleDB(i + 1).Day Then
                            Switch = True
                        End If
                    End If
                End If

                If Switch = True Then
                    Dim temp As c_ScheduleDB
                    temp = glScheduleDB(i)
                    glScheduleDB(i) = glScheduleDB(i + 1)
                    glScheduleDB(i + 1) = temp
                    noSwitch = False
                End If
            Next
        Loop Until noSwitch = True

    End Sub

End Module
