' Builds and runs the player pool creation screen. It offers four multi-select lists (seasons,
' leagues, teams, years), a pool name box, a best-year or all-years choice, and a summary of the
' current selection. ShowPool resets the selections, calls GetSeasonFranchise to fill the
' candidate lists, then calls AddPoolLists to rebuild the grid, which in turn calls ShowSelection.
' The list handlers rewrite the module-level selection arrays; a season change also recomputes the
' candidates, prunes stale selections and rebuilds every list. The arrays here are 1-based with
' element 0 unused, so an upper bound of 0 means empty, and every handler returns early while
' glData.BlockAll is set.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Pool
    ''' <summary>
    ''' Selected years, filled by PoolYearChanged from the last four characters of each selected
    ''' item's text; like the other selection arrays, an upper bound of 0 means nothing is selected.
    ''' </summary>
    Private mYear() As Integer
    ''' <summary>
    ''' Selected season names; when non-empty, GetSeasonFranchise reads candidate leagues, teams and
    ''' years from these seasons' files instead of copying the global lists.
    ''' </summary>
    Private mSeason() As String
    ''' <summary>
    ''' Selected team names, pruned by PoolSeasonChanged to those still offered in mFranchise.
    ''' </summary>
    Private mTeam() As String
    ''' <summary>
    ''' Summary text block created anew by each AddPoolLists run; ShowSelection writes to it, so
    ''' ShowSelection must not run before the first AddPoolLists.
    ''' </summary>
    Private mSelLabel As TextBlock
    ''' <summary>
    ''' Pool name passed to CreatePool; ShowPool resets it to the prompt text.
    ''' </summary>
    Private mPoolName As String
    ''' <summary>
    ''' Multi-year choice taken from the radio button tags: 0 for Best Year, 1 for All Years.
    ''' ShowPool does not reset it, so the last choice carries over after a pool is created.
    ''' </summary>
    Private mPoolYear As Integer
    ''' <summary>
    ''' Team names offered in the team list, 1-based, rebuilt by GetSeasonFranchise.
    ''' </summary>
    Private mFranchise() As String
    ''' <summary>
    ''' Years offered in the year list, held as strings; from season files only positive years are
    ''' collected.
    ''' </summary>
    Private mFranchiseY() As String
    ''' <summary>
    ''' True while ShowPool rebuilds the screen; PoolSeasonChanged checks it in addition to
    ''' glData.BlockAll.
    ''' </summary>
    Private mBlock As Boolean
    ''' <summary>
    ''' Selected league names, pruned on a season change to those still in mFranchiseL.
    ''' </summary>
    Private mLeague() As String
    ''' <summary>
    ''' League names offered in the league list, 1-based.
    ''' </summary>
    Private mFranchiseL() As String

    ''' <summary>
    ''' Fills the three candidate arrays. With no season selected it copies the global lists element
    ''' by element from index 1, keeping their order. Otherwise it reads each selected season's
    ''' Conf.re4 and Teams.re4, adds each name or year not yet present using a linear search, and
    ''' bubble-sorts the results. mSeason must already be allocated, since UBound fails on an
    ''' unallocated array, which is why ShowPool ReDims it first.
    ''' </summary>
    Public Sub GetSeasonFranchise()
        Dim i As Integer
        Dim TotalFranchise As Integer = 0
        Dim TotalFranchiseY As Integer = 0
        Dim TotalFranchiseL As Integer = 0

        If UBound(mSeason) = 0 Then
            ' ReDim without Preserve discards contents left by an earlier season-based call before
            ' the global lists are copied in.
            ReDim mFranchise(UBound(glFranchise))
            ReDim mFranchiseY(UBound(glFranchiseY))
            ReDim mFranchiseL(UBound(glFranchiseL))
            For i = 1 To UBound(glFranchise)
                mFranchise(i) = glFranchise(i)
            Next
            For i = 1 To UBound(glFranchiseY)
                mFranchiseY(i) = glFranchiseY(i)
            Next
            For i = 1 To UBound(glFranchiseL)
                mFranchiseL(i) = glFranchiseL(i)
            Next
        Else
            Dim TConf As Collections.ObjectModel.Collection(Of c_ConfDB)
            For i = 1 To UBound(mSeason)
                TConf = New Collections.ObjectModel.Collection(Of c_ConfDB)
                LSBinary(TConf, glUserPath & "Seasons\" & mSeason(i) & "\Conf.re4", True)
                ' Starts at 1, so the collection's first entry never contributes a league name;
                ' the team loop below does the same.
                For j = 1 To (TConf.Count - 1)
                    Dim Pass As Boolean = True
                    ' Linear duplicate check against the names gathered so far, so a league shared
                    ' by two seasons is listed once. The count starts at 0, so entries are written
                    ' again from index 1 upward.
                    For k = 1 To TotalFranchiseL
                        If mFranchiseL(k) = TConf(j).Name Then Pass = False
                    Next
                    If Pass = True Then
                        TotalFranchiseL += 1
                        ReDim Preserve mFranchiseL(TotalFranchiseL)
                        mFranchiseL(TotalFranchiseL) = TConf(j).Name
                    End If
                Next
            Next
            Dim Success As Boolean = False
            ' Bubble sort: passes repeat until one makes no swap. Example: C, A, B becomes A, C, B
            ' and then A, B, C in the first pass, and a second pass with no swap ends the loop;
            ' with zero or one entries the single pass does nothing.
            Do
                Success = True
                For i = 1 To TotalFranchiseL - 1
                    If mFranchiseL(i) > mFranchiseL(i + 1) Then
                        Dim Temp As String = mFranchiseL(i)
                        mFranchiseL(i) = mFranchiseL(i + 1)
                        mFranchiseL(i + 1) = Temp
                        Success = False
                    End If
                Next
            Loop Until Success = True

            For i = 1 To UBound(mSeason)
                Dim TTeams As New Collections.ObjectModel.Collection(Of c_TeamsDB)
                LSBinary(TTeams, glUserPath & "Seasons\" & mSeason(i) & "\Teams.re4", True)
                For j = 1 To (TTeams.Count - 1)
                    Dim PassF As Boolean = True
                    Dim PassY As Boolean = True
                    ' Names and years are deduplicated separately, so a team appearing in several
                    ' seasons adds one name but may add several years.
                    For k = 1 To TotalFranchise
                        If mFranchise(k) = TTeams(j).Name Then PassF = False
                    Next

                    For k = 1 To TotalFranchiseY
                        If mFranchiseY(k) = TTeams(j).Year Then PassY = False
                    Next

                    If PassF = True Then
                        TotalFranchise += 1
                        ReDim Preserve mFranchise(TotalFranchise)
                        mFranchise(TotalFranchise) = TTeams(j).Name
                    End If

                    ' Years of 0 or less are never offered; PoolSeasonChanged uses 0 as its mark
                    ' for a dropped year.
                    If PassY = True And TTeams(j).Year > 0 Then
                        TotalFranchiseY += 1
                        ReDim Preserve mFranchiseY(TotalFranchiseY)
                        mFranchiseY(TotalFranchiseY) = TTeams(j).Year
                    End If
                Next
            Next
            Do
                Success = True
                For i = 1 To TotalFranchise - 1
                    If mFranchise(i) > mFranchise(i + 1) Then
                        Dim Temp As String = mFranchise(i)
                        mFranchise(i) = mFranchise(i + 1)
                        mFranchise(i + 1) = Temp
                        Success = False
                    End If
                Next
            Loop Until Success = True

            Do
                Success = True
                For i = 1 To TotalFranchiseY - 1
                    ' mFranchiseY holds strings, so this compares text; for years with the same
                    ' number of digits that matches numeric order, e.g. 1927 before 1931.
                    If mFranchiseY(i) > mFranchiseY(i + 1) Then
                        Dim Temp As Integer = mFranchiseY(i)
                        mFranchiseY(i) = mFranchiseY(i + 1)
                        mFranchiseY(i + 1) = Temp
                        Success = False
                    End If
                Next
            Loop Until Success = True
        End If
    End Sub
    ''' <summary>
    ''' Entry point for the screen: clears all four selections to one-element arrays so
    ''' GetSeasonFranchise takes its global-list branch, then rebuilds the lists and sets which
    ''' panels of the season window are shown.
    ''' </summary>
    Public Sub ShowPool()
        glYear = ""
        ' Set before the lists are built so PoolSeasonChanged ignores selection events raised
        ' while the list boxes are filled; cleared only at the end.
        mBlock = True
        ReDim mYear(0)
        ReDim mSeason(0)
        ReDim mTeam(0)
        ReDim mLeague(0)
        GetSeasonFranchise()
        mPoolName = "Enter Pool Name"
        With glSeasonW
            SetHeader(.bdrDraft, .imgDraftLogo)
            .lblDraftName.FontSize = GetFontSize(20, False)
            .lblDraftName.Content = "Player Pool Creation Screen"
        End With
        SetBlankBackground()

        AddPoolLists()
        ' Looked up by name rather than through a field, so the Visibility assignment is resolved
        ' at run time on the returned object.
        glSeasonW.FindName("dp_menumain1").visibility = Visibility.Collapsed
        glSeasonW.dp_Draft.Visibility = Visibility.Visible
        glSeasonW.cmbDraftYear.Visibility = Visibility.Collapsed
        glSeasonW.g_Draft_Setup.Visibility = Visibility.Visible
        glSeasonW.g_Draft_Left.Visibility = Visibility.Collapsed
        glSeasonW.g_Draft_Top.Visibility = Visibility.Collapsed
        glSeasonW.dg_Draft.Visibility = Visibility.Collapsed
        glSeasonW.cmbDraftYear.Visibility = Visibility.Collapsed
        glSeasonW.stkDraftRoster.Visibility = Visibility.Visible
        glSeasonW.stkDraftRoster.Children.Clear()
        glSeasonW.dp_Create_Exhibition.Visibility = Visibility.Collapsed

        mBlock = False
    End Sub

    ''' <summary>
    ''' Clears and rebuilds every control in the setup grid from the current module state, so it can
    ''' run again after any change. Column 0 holds seasons, column 1 leagues above teams, column 2
    ''' years, column 3 file buttons, name, multi-year options, summary and the create button, and
    ''' column 4 help text. glData.BlockAll stays True for the whole build so handlers ignore events
    ''' raised by pre-selecting items.
    ''' </summary>
    Public Sub AddPoolLists()
        glData.BlockAll = True
        glSeasonW.g_Draft_Setup.Children.Clear()
        SetGrid(glSeasonW.g_Draft_Setup, 2, 6, 0, "11111")
        glSeasonW.g_Draft_Setup.RowDefinitions(0).Height = New GridLength(1, GridUnitType.Auto)
        glSeasonW.g_Draft_Setup.RowDefinitions(1).Height = New GridLength(1, GridUnitType.Auto)
        Dim stk As New StackPanel
        AddStkTB(stk, "Select Full Season(s)", 0, "CI$-", "")
        Dim lst As New ListBox
        Grid.SetColumn(stk, 0)
        glSeasonW.g_Draft_Setup.Children.Add(stk)
        stk.Children.Add(lst)
        lst.Margin = New Thickness(GetThickness(8))
        lst.Width = glSeasonW.ActualWidth / 6
        lst.HorizontalAlignment = HorizontalAlignment.Center
        lst.SelectionMode = SelectionMode.Multiple
        lst.MaxHeight = glSeasonW.ActualHeight * 0.8
        AddHandler lst.SelectionChanged, AddressOf PoolSeasonChanged
        ' glSeasons is 0-based, unlike the module arrays; each item's Tag is its index there,
        ' though the handlers read selections back from the item text instead.
        For i = 0 To (glSeasons.Count - 1)
            Dim lstItem As New ListBoxItem
            lstItem.Content = Trim(glSeasons(i))
            lstItem.Tag = Format(i)
            lstItem.FontSize = GetFontSize(11, False)
            ' Re-selects items already in mSeason so a rebuild keeps the user's choices visible;
            ' the league, team and year lists do the same.
            For j = 1 To UBound(mSeason)
                If glSeasons(i) = mSeason(j) Then lstItem.IsSelected = True
            Next
            lst.Items.Add(lstItem)
        Next

        stk = New StackPanel
        AddStkTB(stk, "Select Specific League(s)", 0, "CI$-", "")
        lst = New ListBox
        Grid.SetColumn(stk, 1)
        glSeasonW.g_Draft_Setup.Children.Add(stk)
        stk.Children.Add(lst)
        lst.Margin = New Thickness(GetThickness(8))
        lst.Width = glSeasonW.ActualWidth / 6
        lst.HorizontalAlignment = HorizontalAlignment.Center
        lst.SelectionMode = SelectionMode.Multiple
        ' The league list is kept to a tenth of the window height because the team list shares
        ' this column below it.
        lst.MaxHeight = glSeasonW.ActualHeight * 0.1
        AddHandler lst.SelectionChanged, AddressOf PoolLeagueChanged
        For i = 1 To UBound(mFranchiseL)
            Dim lstItem As New ListBoxItem
            lstItem.Content = Trim(mFranchiseL(i))
            lstItem.Tag = Format(i)
            lstItem.FontSize = GetFontSize(11, False)
            For j = 1 To UBound(mLeague)
                If mFranchiseL(i) = mLeague(j) Then lstItem.IsSelected = True
            Next
            lst.Items.Add(lstItem)
        Next

        ' Added to the same stack as the league list, so both sit in column 1.
        AddStkTB(stk, "Select Specific Team(s)", 0, "CI$-", "")
        lst = New ListBox
        stk.Children.Add(lst)
        lst.Margin = New Thickness(GetThickness(8))
        lst.Width = glSeasonW.ActualWidth / 6
        lst.HorizontalAlignment = HorizontalAlignment.Center
        lst.SelectionMode = SelectionMode.Multiple
        lst.MaxHeight = glSeasonW.ActualHeight * 0.67
        AddHandler lst.SelectionChanged, AddressOf PoolTeamChanged
        For i = 1 To UBound(mFranchise)
            Dim lstItem As New ListBoxItem
            lstItem.Content = Trim(mFranchise(i))
            lstItem.Tag = Format(i)
            lstItem.FontSize = GetFontSize(11, False)
            For j = 1 To UBound(mTeam)
                If mFranchise(i) = mTeam(j) Then lstItem.IsSelected = True
            Next
            lst.Items.Add(lstItem)
        Next

        stk = New StackPanel
        AddStkTB(stk, "Select Specific Year(s)", 0, "CI$-", "")
        lst = New ListBox
        Grid.SetColumn(stk, 2)
        glSeasonW.g_Draft_Setup.Children.Add(stk)
        stk.Children.Add(lst)
        lst.Margin = New Thickness(GetThickness(8))
        lst.Width = glSeasonW.ActualWidth / 6
        lst.HorizontalAlignment = HorizontalAlignment.Center
        lst.SelectionMode = SelectionMode.Multiple
        lst.MaxHeight = glSeasonW.ActualHeight * 0.8
        AddHandler lst.SelectionChanged, AddressOf PoolYearChanged
        For i = 1 To UBound(mFranchiseY)
            Dim lstItem As New ListBoxItem
            lstItem.Content = Format(mFranchiseY(i))
            lstItem.Tag = Format(i)
            lstItem.FontSize = GetFontSize(11, False)
            ' Compares a string year with an integer year, which Visual Basic converts between.
            For j = 1 To UBound(mYear)
                If mFranchiseY(i) = mYear(j) Then lstItem.IsSelected = True
            Next
            lst.Items.Add(lstItem)
        Next

        ' Column 3 scrolls vertically once its option groups exceed 80% of the window height;
        ' column 4 below is built the same way.
        Dim scr As New ScrollViewer
        scr.VerticalAlignment = VerticalAlignment.Top
        scr.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
        stk = New StackPanel
        scr.Content = stk
        scr.Height = glSeasonW.ActualHeight * 0.8
        stk.HorizontalAlignment = Windows.HorizontalAlignment.Center
        Grid.SetColumn(scr, 3)
        glSeasonW.g_Draft_Setup.Children.Add(scr)

        Dim g As Grid = AddGridStructureOption("File Management", stk, glSeasonW, 0, False, False)
        AddGridRow(g, 0)
        g.Children.Add(AddButton("DELETE Existing Pool", "", 66, g.RowDefinitions.Count - 1, 0, True, False, False, True, 1, False, glSeasonW.ActualWidth / 6, 1, True, False, False))
        AddGridRow(g, 0)
        g.Children.Add(AddButton("DELETE Existing Single Team", "", 85, g.RowDefinitions.Count - 1, 0, True, False, False, True, 1, False, glSeasonW.ActualWidth / 6, 1, True, False, False))

        g = AddGridStructureOption("Pool Name", stk, glSeasonW, 0, False, False)
        AddGridRow(g, 0)
        Dim tb As New TextBox
        tb.Background = Brushes.White
        tb.Foreground = Brushes.Black
        tb.VerticalAlignment = VerticalAlignment.Bottom
        tb.HorizontalAlignment = HorizontalAlignment.Left
        tb.FontSize = GetFontSize(12, False)
        tb.HorizontalContentAlignment = HorizontalAlignment.Left
        tb.Margin = New Thickness(2)
        tb.Text = mPoolName
        AddHandler tb.TextChanged, AddressOf PoolName_Changed
        tb.MinWidth = glSeasonW.ActualWidth / 6
        tb.FontWeight = FontWeights.Bold
        ' All text starts selected so that typing replaces the prompt instead of appending to it.
        tb.SelectAll()
        g.Children.Add(tb)

        g = AddGridStructureOption("Multi-Year Players", stk, glSeasonW, 0, False, False)

        ' Two radio buttons whose Tag, 0 or 1, is the value PoolYear_Checked stores in mPoolYear;
        ' each gets its own row followed by a row of explanatory text.
        For i = 0 To 1
            Dim strb As String = ""
            Select Case i
                Case 0 : strb = "Best Year"
                Case 1 : strb = "All Years"
            End Select
            Dim rb As RadioButton = GetOptionsRadioButton(strb)
            rb.Tag = Format(i)
            rb.GroupName = "DraftType"
            ' Checking here raises Checked while BlockAll is True, so the handler ignores it;
            ' mPoolYear already holds the matching value.
            rb.IsChecked = (mPoolYear = i)
            AddHandler rb.Checked, AddressOf PoolYear_Checked
            AddGridRow(g, 0)
            Grid.SetRow(rb, g.RowDefinitions.Count - 1)
            g.Children.Add(rb)
            AddGridRow(g, 0)
            Select Case i
                Case 0 : AddGridTB(g, "Will only select the best year for a player if he appears in more than one year.  Best year is defined by highest WAR.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
                Case 1 : AddGridTB(g, "Will select every instance of a player.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
            End Select
        Next

        g = AddGridStructureOption("Selected Options", stk, glSeasonW, 0, False, False)
        AddGridRow(g, 0)
        ' A new text block on each rebuild; the previous one leaves with the cleared grid, and
        ' ShowSelection writes only to the current one.
        mSelLabel = New TextBlock
        mSelLabel.HorizontalAlignment = Windows.HorizontalAlignment.Center
        mSelLabel.TextAlignment = TextAlignment.Center
        mSelLabel.TextWrapping = TextWrapping.Wrap
        mSelLabel.FontSize = GetFontSize(11, False)
        mSelLabel.FontWeight = FontWeights.Bold
        Grid.SetRow(mSelLabel, g.RowDefinitions.Count - 1)
        g.Children.Add(mSelLabel)

        ' Fills the summary as soon as the label exists, reflecting the selections kept across the
        ' rebuild.
        ShowSelection()

        g = AddGridStructureOption("Pool Creation", stk, glSeasonW, 0, False, False)
        AddGridRow(g, 0)
        g.Children.Add(AddButton("Create Pool", "", 67, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 10, 1, True, False, False))

        scr = New ScrollViewer
        scr.VerticalAlignment = VerticalAlignment.Top
        scr.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
        stk = New StackPanel
        scr.Content = stk
        scr.Height = glSeasonW.ActualHeight * 0.8
        stk.HorizontalAlignment = Windows.HorizontalAlignment.Center
        Grid.SetColumn(scr, 4)
        glSeasonW.g_Draft_Setup.Children.Add(scr)

        g = AddGridStructureOption("Pool Size", stk, glSeasonW, 0, False, False)
        AddGridRow(g, 0)
        AddGridTB(g, "Try and ensure the size of your pool matches the requirements of your draft season. A very large pool will slow down the drafting process (possibly significantly).  Conversely a small pool will result in player usage requirements not being met by the teams in your league", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        g = AddGridStructureOption("Single Season Draft", stk, glSeasonW, 0, False, False)
        AddGridRow(g, 0)
        AddGridTB(g, "If you want to draft all players currently in your draft season then you do not need to create a player pool.  Instead, go to the draft screen, select your season and select the 'Use Existing Players' pool option.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        g = AddGridStructureOption("Season Selection", stk, glSeasonW, 0, False, False)
        AddGridRow(g, 0)
        AddGridTB(g, "Selecting one or more seasons will confine your selection options to teams and years in those seasons.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        g = AddGridStructureOption("Team Selection", stk, glSeasonW, 0, False, False)
        AddGridRow(g, 0)
        AddGridTB(g, "If you have also selected a season this will allow you to select specific teams from with the season(s).  If not, this option will allow you to select one or more teams and select a specific range of years to include.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        g = AddGridStructureOption("Year Selection", stk, glSeasonW, 0, False, False)
        AddGridRow(g, 0)
        AddGridTB(g, "The year selection should be used either to further refine the season and team selection, or to globally select players from a specific or range of years.  It should NOT be seen as an alternative to selecting a full season.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        ' Released only after every control exists, so later user changes reach the handlers.
        glData.BlockAll = False
    End Sub

    ''' <summary>
    ''' Reads the Tag of the checked button; Val turns "1" into 1 for All Years.
    ''' </summary>
    Public Sub PoolYear_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        e.Handled = True
        If glData.BlockAll = True Then Exit Sub
        Dim a As Object = CType(e.Source, FrameworkElement).Tag
        mPoolYear = Val(a)
    End Sub

    ''' <summary>
    ''' Keeps mPoolName in step with every edit of the text box.
    ''' </summary>
    Public Sub PoolName_Changed(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        If glData.BlockAll = True Then Exit Sub
        mPoolName = CType(sender, TextBox).Text
    End Sub

    ''' <summary>
    ''' Writes the selection summary. The "all players" text shows only when seasons, leagues,
    ''' teams and years are all empty. A league-only selection takes the other branch and lists
    ''' the leagues.
    ''' Chr(13) separates the groups.
    ''' </summary>
    Public Sub ShowSelection()
        Dim r As String = ""
        If UBound(mYear) = 0 And UBound(mSeason) = 0 And UBound(mTeam) = 0 And UBound(mLeague) = 0 Then
            r = "Selecting all players from all available seasons"
        Else
            ' Example: seasons S1 and S2 with year 1927 give "Selecting players from", then "S1,
            ' S2", then "1927", each followed by Chr(13); groups with nothing selected add
            ' nothing.
            r = "Selecting players from" & Chr(13)
            If UBound(mSeason) > 0 Then
                For i = 1 To UBound(mSeason)
                    r &= mSeason(i)
                    ' Comma only between items, none after the last.
                    If i <> UBound(mSeason) Then
                        r &= ", "
                    End If
                Next
                r &= Chr(13)
            End If

            If UBound(mLeague) > 0 Then
                For i = 1 To UBound(mLeague)
                    r &= mLeague(i)
                    If i <> UBound(mLeague) Then
                        r &= ", "
                    End If
                Next
                r &= Chr(13)
            End If

            If UBound(mTeam) > 0 Then
                For i = 1 To UBound(mTeam)
                    r &= mTeam(i)
                    If i <> UBound(mTeam) Then
                        r &= ", "
                    End If
                Next
                r &= Chr(13)
            End If

            If UBound(mYear) > 0 Then
                For i = 1 To UBound(mYear)
                    r &= mYear(i)
                    If i <> UBound(mYear) Then
                        r &= ", "
                    End If
                Next
                r &= Chr(13)
            End If
        End If

        mSelLabel.Text = r
    End Sub

    ''' <summary>
    ''' Rebuilds mYear from the whole current selection instead of tracking single additions or
    ''' removals. A ListBoxItem's string form is its type name, a colon and its content, so the last
    ''' four characters are the year: for content 1927, Right gives "1927" and Val gives 1927.
    ''' sender is late-bound, so SelectedItems is reached at run time.
    ''' </summary>
    Private Sub PoolYearChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        e.Handled = True
        If glData.BlockAll = True Then Exit Sub
        ' Size equals the selection count, so index 0 stays unused and an empty selection leaves
        ' an empty array.
        ReDim mYear(sender.selecteditems.Count)
        For i = 1 To sender.selecteditems.Count
            Dim r As String = sender.selecteditems(i - 1).ToString
            mYear(i) = Val(Right(r, 4))
        Next
        ShowSelection()
    End Sub

    ''' <summary>
    ''' Besides recording the seasons, recomputes the candidates, drops selections no longer offered
    ''' and rebuilds the whole setup grid, replacing the list box that raised this event. mBlock
    ''' stops it running while ShowPool builds the screen.
    ''' </summary>
    Private Sub PoolSeasonChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        e.Handled = True
        If glData.BlockAll = True Or mBlock = True Then Exit Sub
        ReDim mSeason(sender.selecteditems.Count)
        For i = 1 To sender.selecteditems.Count
            ' The item text is the ListBoxItem type name, a colon and the content, so element 1
            ' after splitting on ":" is the season name.
            Dim r() As String = Split(sender.selecteditems(i - 1).ToString, ":")
            mSeason(i) = Trim(r(1))
        Next
        ' Changing seasons changes which teams and years are offered. Selected leagues, teams and
        ' years no longer on offer are dropped below.
        GetSeasonFranchise()

        Dim RedoTeam As Boolean = False
        ' Stale teams are blanked first and removed in a second step; an empty string marks a
        ' removal.
        For i = 1 To UBound(mTeam)
            Dim Found As Boolean = False
            For j = 1 To UBound(mFranchise)
                If mFranchise(j) = mTeam(i) Then Found = True : Exit For
            Next
            If Found = False Then
                mTeam(i) = ""
                RedoTeam = True
            End If
        Next

        If RedoTeam = True Then
            ' Compaction example: mTeam = (_, A, B) with B no longer offered becomes (_, A, "")
            ' and then (_, A) with upper bound 1.
            Dim tTeam(0) As String
            For i = 1 To UBound(mTeam)
                If mTeam(i) <> "" Then
                    ReDim Preserve tTeam(UBound(tTeam) + 1)
                    tTeam(UBound(tTeam)) = mTeam(i)
                End If
            Next
            ReDim mTeam(UBound(tTeam))
            For i = 1 To UBound(tTeam)
                mTeam(i) = tTeam(i)
            Next
        End If

        RedoTeam = False
        For i = 1 To UBound(mLeague)
            Dim Found As Boolean = False
            For j = 1 To UBound(mFranchiseL)
                If mFranchiseL(j) = mLeague(i) Then Found = True : Exit For
            Next
            If Found = False Then
                mLeague(i) = ""
                RedoTeam = True
            End If
        Next

        If RedoTeam = True Then
            Dim tLeague(0) As String
            For i = 1 To UBound(mLeague)
                If mLeague(i) <> "" Then
                    ReDim Preserve tLeague(UBound(tLeague) + 1)
                    tLeague(UBound(tLeague)) = mLeague(i)
                End If
            Next
            ReDim mLeague(UBound(tLeague))
            For i = 1 To UBound(tLeague)
                mLeague(i) = tLeague(i)
            Next
        End If

        RedoTeam = False
        ' 0 marks a removed year here, as an empty string does for teams and leagues.
        For i = 1 To UBound(mYear)
            Dim Found As Boolean = False
            For j = 1 To UBound(mFranchiseY)
                If mFranchiseY(j) = mYear(i) Then Found = True : Exit For
            Next
            If Found = False Then
                mYear(i) = 0
                RedoTeam = True
            End If
        Next

        If RedoTeam = True Then
            Dim tYear(0) As Integer
            For i = 1 To UBound(mYear)
                If mYear(i) <> 0 Then
                    ReDim Preserve tYear(UBound(tYear) + 1)
                    tYear(UBound(tYear)) = mYear(i)
                End If
            Next
            ReDim mYear(UBound(tYear))
            For i = 1 To UBound(tYear)
                mYear(i) = tYear(i)
            Next
        End If

        ' Rebuilding shows the new candidates and, through the pre-selection loops, only the
        ' surviving selections.
        AddPoolLists()
        ShowSelection()
    End Sub

    ''' <summary>
    ''' Uses the same read-back as the season and league handlers: the text after the colon in each
    ''' selected item's string form. Unlike a season change, it leaves the candidate lists
    ''' unchanged.
    ''' </summary>
    Private Sub PoolTeamChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        e.Handled = True
        If glData.BlockAll = True Then Exit Sub
        ReDim mTeam(sender.selecteditems.Count)
        For i = 1 To sender.selecteditems.Count
            Dim r() As String = Split(sender.selecteditems(i - 1).ToString, ":")
            mTeam(i) = Trim(r(1))
        Next
        ShowSelection()
    End Sub

    Private Sub PoolLeagueChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        e.Handled = True
        If glData.BlockAll = True Then Exit Sub
        ReDim mLeague(sender.selecteditems.Count)
        For i = 1 To sender.selecteditems.Count
            Dim r() As String = Split(sender.selecteditems(i - 1).ToString, ":")
            mLeague(i) = Trim(r(1))
        Next
        ShowSelection()
    End Sub

    ''' <summary>
    ''' Clears the three draft grids, hides the draft panel and returns to main screen menu 1; the
    ''' selection arrays are left as they are until ShowPool resets them.
    ''' </summary>
    Public Sub Pool_Close(sender As Object, e As System.Windows.RoutedEventArgs)
        e.Handled = True
        If glData.BlockAll = True Then e.Handled = True : Exit Sub

        glSeasonW.g_Draft_Setup.Children.Clear()
        glSeasonW.g_Draft_Left.Children.Clear()
        glSeasonW.g_Draft_Top.Children.Clear()
        glSeasonW.dp_Draft.Visibility = Visibility.Collapsed
        ShowMainScreenMenu(1)
    End Sub

    ''' <summary>
    ''' BlockAll is raised before the grid is cleared so no handler reacts while CreatePool runs.
    ''' ShowPool then resets the selections and name and rebuilds the screen, and its AddPoolLists
    ''' call already leaves BlockAll False before the last line.
    ''' </summary>
    Public Sub Pool_Create(sender As Object, e As System.Windows.RoutedEventArgs)
        e.Handled = True
        If glData.BlockAll = True Then Exit Sub
        glData.BlockAll = True
        glSeasonW.g_Draft_Setup.Children.Clear()
        ' All four selections, the multi-year choice and the name go to CreatePool as they stand;
        ' an empty selection arrives with an upper bound of 0.
        CreatePool(mSeason, mLeague, mTeam, mYear, mPoolYear, mPoolName)
        ShowPool()
        glData.BlockAll = False
    End Sub
End Module
