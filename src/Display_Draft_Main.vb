' Runs the interactive player draft screen inside the season window. A left panel lists teams in
' pick order under human or AI control, a top panel shows the round, the on-clock team's position
' totals, action buttons and position filters, and a data grid lists undrafted batters or
' pitchers. A filter routine fills the shared index list glSplitStatsSort from glBattersDB or
' glPitchersDB, a bubble sort orders it by the code in glRep.Sort, and a render routine turns it
' into a DataTable bound to dg_Draft. A double click stores a pending choice in
' glDraft.LastPicked, and confirming runs Draft_Select, which assigns the player and his linked
' record, updates the team's tallies and calls MoveDraftOn to advance pick and round, either
' redrawing for a human team or handing off to AIDraftPick. The module fields carry state between
' these event handlers, so ShowTopPanel must rebuild the panel containers before the Update
' routines that fill them are called.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Draft_Main

    ''' <summary>
    ''' True while the screen lists batters (filters 0 to 8) and False for pitchers. Draft_Filter
    ''' sets it from the filter index, and Draft_Select restores it after forcing a side.
    ''' </summary>
    Dim mBatting As Boolean
    ''' <summary>
    ''' Index of the selected filter button in UpdateStack2: 0 to 8 are the batting positions C to
    ''' DH, 9 to 13 the pitcher roles SP to CL, and 14 to 16 the L/R, FB and GB pitcher lists.
    ''' </summary>
    Dim mFilter As Integer = 0
    ''' <summary>
    ''' Containers rebuilt on every ShowTopPanel call: 0 holds the round line, 1 the on-clock team
    ''' summary, 2 the filter buttons, and 3 the action buttons and AI options. The UpdateStack
    ''' routines clear and refill whichever container is current, so they must not run before
    ''' ShowTopPanel has created it.
    ''' </summary>
    Dim stk(3) As StackPanel 'Top panel sections
    ''' <summary>
    ''' Prompt area in row 4 of the team summary and the column holding the pick buttons.
    ''' UpdateStack1 replaces both and UpdateBorder fills them, so UpdateBorder always writes into
    ''' the summary drawn last.
    ''' </summary>
    Dim mBorder As New Border
    Dim mBorder1 As New Border

    ''' <summary>
    ''' Entry point for the draft screen. It resets the view to the catcher list sorted by defense,
    ''' hides the setup and roster controls, rebuilds both panels and shows the grid.
    ''' </summary>
    Sub ShowMainDraft()

        mFilter = 0 'Always select catchers when display main draft screen
        mBatting = True
        glDraft.LastPicked = 0 'A pending choice may index the pitchers; the screen opens on batters
        glRep = New c_Rep
        ' 888 is the defense sort in SortDraftB and matches the FLD column code, so the catcher
        ' list opens ordered by fielding with that header bold.
        glRep.Sort = 888

        glSeasonW.cmbDraftYear.Visibility = Visibility.Collapsed
        glSeasonW.stkDraftRoster.Visibility = Visibility.Collapsed
        glSeasonW.dg_Draft.Visibility = Visibility.Collapsed
        glSeasonW.g_Draft_Setup.Visibility = Visibility.Collapsed
        glSeasonW.dp_mnumain.Visibility = Visibility.Collapsed

        ' A double click on a row of the player grid chooses that player.
        RemoveHandler glSeasonW.dg_Draft.MouseDoubleClick, AddressOf DraftGrid_DoubleClick
        ' Paired with the RemoveHandler just before it, so reopening the screen leaves a single
        ' subscription and a double click is handled once.
        AddHandler glSeasonW.dg_Draft.MouseDoubleClick, AddressOf DraftGrid_DoubleClick

        ShowLeftPanel() 'Show teams in order of draft and AI status
        ' Fills glSplitStatsSort with undrafted catchers before ShowTopPanel renders that list
        ' into the grid.
        GetDraftFilterB() 'Get batter list
        ShowTopPanel() 'Show buttons and players on screen
        glSeasonW.g_Draft_Left.Visibility = Visibility.Visible
        glSeasonW.g_Draft_Top.Visibility = Visibility.Visible
        glSeasonW.dg_Draft.Visibility = Visibility.Visible

    End Sub
    ''' <summary>
    ''' Redraws the draft order list. Row 0 holds the title, row 1 the ALL AI and NO AI buttons, and
    ''' slot i of the order sits on row i + 1. Team indexes start at 1, so glTeamsDB.Count - 1 teams
    ''' need Count + 1 rows.
    ''' </summary>
    Sub ShowLeftPanel()

        With glSeasonW

            .g_Draft_Left.Children.Clear()
            ' The panel is cleared but left empty while an automatic finish runs, so nothing is
            ' drawn between AI picks.
            If glDraft.AutoFinish Then Return

            SetGrid(.g_Draft_Left, glTeamsDB.Count + 1, 3, .ActualHeight / 40, "282")
            .g_Draft_Left.Margin = New Thickness(5, 0, 0, 0)

            Dim stk As New StackPanel
            stk.Orientation = Orientation.Horizontal
            Grid.SetRow(stk, 1)
            Grid.SetColumnSpan(stk, 99)
            stk.HorizontalAlignment = HorizontalAlignment.Center
            stk.Children.Add(AddButton("ALL AI", "", 70, 0, 0, True, False, False, False, 1, False, .ActualWidth / 30, 1, False, False, False))
            stk.Children.Add(AddButton("NO AI", "", 71, 0, 0, True, False, False, False, 1, False, .ActualWidth / 30, 1, False, False, False))
            ' Both AI buttons are hidden once the draft is stopped or finished.
            If glDraft.Over Or glDraft.AutoFinish Then stk.Visibility = Visibility.Hidden
            .g_Draft_Left.Children.Add(stk)
            AddGridTB(.g_Draft_Left, "Draft Order", Brushes.Black, 0, 0, "LB", 11, 1, 2, "", "")

            ' i is the pick slot and glDraft.Order(i) is the team index in that slot. For example,
            ' with Order(1) = 3 the first team row names team 3.
            For i As Integer = 1 To glTeamsDB.Count - 1
                Dim bold = ""
                ' The current pick gets an "i >>" marker in column 0, and its team name is bolded.
                If glDraft.Pick = i Then
                    bold = "B"
                    AddGridTB(.g_Draft_Left, Format(i, "") + " >>", Brushes.Black, i + 1, 0, "R", 11, 1, 1, "", "")
                End If
                AddGridTB(.g_Draft_Left, glTeamsDB(glDraft.Order(i)).Name, Brushes.Black, i + 1, 1, "L" + bold, 11, 1, 1, "", "")
                ' Takes the last child, the text block AddGridTB just added, so the handler and
                ' Tag attach to the name. The Tag carries the team index, not the slot number, for
                ' DraftRosterView_Click.
                Dim tb As TextBlock = .g_Draft_Left.Children(.g_Draft_Left.Children.Count - 1)
                AddHandler tb.MouseDown, AddressOf DraftRosterView_Click
                tb.Tag = glDraft.Order(i)
                ' Human teams show " H " in bold and AI teams show "AI" in plain text. Clicking
                ' the label toggles control through DraftAI_Click.
                Dim ai = " H "
                bold = "B"
                If glDraft.Teams(glDraft.Order(i)).AI Then
                    ai = "AI"
                    bold = ""
                End If
                AddGridTB(.g_Draft_Left, ai, Brushes.Black, i + 1, 2, "C" + bold, 11, 1, 1, "", "")
                tb = .g_Draft_Left.Children(.g_Draft_Left.Children.Count - 1)
                AddHandler tb.MouseDown, AddressOf DraftAI_Click
                tb.Tag = glDraft.Order(i)
            Next

            .g_Draft_Left.Refresh()

        End With

    End Sub
    ''' <summary>
    ''' Opens the roster of the team whose name was clicked in the left panel, using the team index
    ''' stored in its Tag.
    ''' </summary>
    Sub DraftRosterView_Click(sender As Object, e As RoutedEventArgs)

        Dim tc As Integer = Val(CType(sender, FrameworkElement).Tag)
        ' Marking the event handled stops it from bubbling up to parent elements.
        e.handled = True
        glData.Team = tc
        DisplayDraftRoster()

    End Sub
    ''' <summary>
    ''' Hands every team to the AI and redraws both panels, so the on-clock team's Skip Pick button
    ''' becomes AI Pick.
    ''' </summary>
    Sub Draft_ALLAI()

        For i As Integer = 1 To glTeamsDB.Count - 1
            glDraft.Teams(i).AI = True
        Next

        ShowLeftPanel()
        ShowTopPanel()

    End Sub
    ''' <summary>
    ''' Puts every team under human control; the redraw swaps any AI Pick button for Skip Pick.
    ''' </summary>
    Sub Draft_NOAI()

        For i As Integer = 1 To glTeamsDB.Count - 1
            glDraft.Teams(i).AI = False
        Next

        ShowLeftPanel()
        ShowTopPanel()

    End Sub
    ''' <summary>
    ''' Toggles AI control for the team in the clicked label's Tag and redraws both panels, since
    ''' the left panel label and the top panel's pick buttons both depend on that flag.
    ''' </summary>
    Sub DraftAI_Click(sender As Object, e As RoutedEventArgs)

        Dim tc As Integer = Val(CType(sender, FrameworkElement).Tag)
        glDraft.Teams(tc).AI = Not glDraft.Teams(tc).AI
        e.handled = True

        ShowLeftPanel()
        ShowTopPanel()

    End Sub

    'TOP PANEL -----------------------------------------
    Sub UpdateStack0()

        stk(0).Children.Clear()
        If glDraft.AutoFinish Then Return
        ' Shows the round and the slot on the clock, for example "Round: 3, Pick 5". The pick is
        ' the slot number in glDraft.Order, not the team index.
        AddStkTB(stk(0), "Round: " + Format(glDraft.Round, "") + ", Pick " + Format(glDraft.Pick, ""), 0, "$B--", "")

    End Sub
    ''' <summary>
    ''' Draws one button per filter. Each tag is the index as text, which Draft_Filter reads back
    ''' through Val, and the button whose index equals mFilter is highlighted.
    ''' </summary>
    Sub UpdateStack2()

        stk(2).Children.Clear()
        If glDraft.AutoFinish Then Return

        ' The order of these labels fixes the filter indexes used by GetDraftFilterB,
        ' GetDraftFilterP and the DraftRole mapping, so inserting a label shifts the meaning of
        ' every later index.
        Dim ary As String() = Split("C*1B*2B*3B*SS*LF*CF*RF*DH*SP*LR*MR*SU*CL*L/R*FB*GB", "*")

        For i As Integer = 0 To UBound(ary)
            stk(2).Children.Add(AddButton(ary(i), Format(i, ""), 59, 0, 0, True, i = mFilter, False, False, 1, False, glSeasonW.ActualWidth / 40, 1, False, False, False))
        Next

    End Sub
    ''' <summary>
    ''' Builds the action buttons in a four-column grid. Column 3 holds Restart, column 2 the
    ''' finishing or automatic buttons, and column 1 the remaining actions. While the draft runs,
    ''' column 0 holds the AI display options.
    ''' </summary>
    Sub UpdateStack3()

        stk(3).Children.Clear()
        If glDraft.AutoFinish Then Return

        Dim g As New Grid
        SetGrid(g, 1, 4, 0, "1111")
        stk(3).Children.Add(g)
        g.HorizontalAlignment = HorizontalAlignment.Stretch
        stk(3).HorizontalAlignment = HorizontalAlignment.Center

        Dim stk1 As New StackPanel
        stk1.Orientation = Orientation.Vertical
        stk1.HorizontalAlignment = HorizontalAlignment.Center
        stk1.VerticalAlignment = VerticalAlignment.Top
        Grid.SetColumn(stk1, 1)
        g.Children.Add(stk1)

        Dim stk2 As New StackPanel
        stk2.Orientation = Orientation.Vertical
        stk2.HorizontalAlignment = HorizontalAlignment.Center
        stk2.VerticalAlignment = VerticalAlignment.Top
        Grid.SetColumn(stk2, 2)
        g.Children.Add(stk2)

        Dim stk3 As New StackPanel
        stk3.Orientation = Orientation.Vertical
        stk3.HorizontalAlignment = HorizontalAlignment.Center
        stk3.VerticalAlignment = VerticalAlignment.Top
        Grid.SetColumn(stk3, 3)
        g.Children.Add(stk3)

        ' A stopped or finished draft offers only Restart, Complete Draft, Review and Continue
        ' Draft.
        If glDraft.Over Then
            stk3.Children.Add(AddButton("Restart", "", 75, 0, 0, True, False, False, True, 1, False, glSeasonW.ActualWidth / 20, 1, False, True, False))
            stk2.Children.Add(AddButton("Complete" + vbCr + "Draft", "", 78, 0, 0, True, True, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, True, False))
            stk1.Children.Add(AddButton("Review", "", 79, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
            stk1.Children.Add(AddButton("Continue" + vbCr + "Draft", "", 95, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
        Else
            stk3.Children.Add(AddButton("Restart", "", 75, 0, 0, True, False, False, True, 1, False, glSeasonW.ActualWidth / 20, 1, False, True, False))
            stk2.Children.Add(AddButton("Auto" + vbCr + "Round", "", 72, 0, 0, True, True, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, True, False))
            stk2.Children.Add(AddButton("Auto" + vbCr + "Finish", "", 73, 0, 0, True, True, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, True, False))
            ' Reorder and Stop Draft appear only when the first slot of a round is on the clock.
            If glDraft.Pick = 1 Then stk1.Children.Add(AddButton("Reorder", "", 74, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
            ' Save is left out when only one team drafts.
            If Not gldraft.SingleTeam Then stk1.Children.Add(AddButton("Save", "", 76, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
            stk1.Children.Add(AddButton("Review", "", 79, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
            If glDraft.Pick = 1 Then stk1.Children.Add(AddButton("Stop" + vbCr + "Draft", "", 96, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, True, False))

            ' stk1 is reused for a new stack in column 0 that spans all rows and holds the AI
            ' option controls.
            stk1 = New StackPanel
            stk1.Orientation = Orientation.Vertical
            stk1.HorizontalAlignment = HorizontalAlignment.Center
            stk1.VerticalAlignment = VerticalAlignment.Top
            Grid.SetRowSpan(stk1, 99)
            Grid.SetColumn(stk1, 0)
            g.Children.Add(stk1)
            Dim g1 As New Grid
            SetGrid(g1, 0, 1, 0, "1")
            stk1.Children.Add(g1)

            g1.Children.Add(Display_Options_New.GetOptionsCheckbox(g1, "Display AI Pick", "DisplayAI", 3, False, False))
            g1.Children.Add(Display_Options_New.GetOptionsCheckbox(g1, "Click After AI Pick", "ClickAI", 3, False, False))
            g1.Children.Add(Display_Options_New.GetOptionsCheckbox(g1, "Stop After AI Pick", "StopAI", 3, False, False))
            ' The delay slider is given a range of 0 to 5, with end labels "0s" and "5s".
            g1.Children.Add(Display_Options_New.GetOptionsSlider(g1, "Display Delay:", "0s ", " 5s", "DelayAI", 3, 0, 5))

        End If

    End Sub
    ''' <summary>
    ''' Stops drafting. With Over set, the left panel hides the AI buttons, the top panel offers
    ''' Complete and Continue, and ShowTopPanel collapses the player grid.
    ''' </summary>
    Sub Draft_Stop(sender As Object, e As RoutedEventArgs)

        e.handled = True
        glDraft.Over = True

        ShowLeftPanel()
        ShowTopPanel()

    End Sub
    ''' <summary>
    ''' Resumes a stopped draft. The player list is rebuilt for the side on screen before redrawing,
    ''' because ShowTopPanel renders whatever glSplitStatsSort holds.
    ''' </summary>
    Sub Draft_Continue(sender As Object, e As RoutedEventArgs)

        e.handled = True
        glDraft.Over = False

        If mBatting Then
            GetDraftFilterB()
        Else
            GetDraftFilterP()
        End If

        ShowLeftPanel()
        ShowTopPanel()

    End Sub
    ''' <summary>
    ''' Fills the prompt and button areas that UpdateStack1 placed in the team summary. With a
    ''' pending choice it shows the player with Confirm and Cancel. Otherwise it shows AI Pick or
    ''' Skip Pick, depending on who controls the on-clock team, plus Roster. When bAI is True both
    ''' areas stay empty, so no button can be pressed during an AI pick.
    ''' </summary>
    Sub UpdateBorder(bAI As Boolean)

        ' After the draft ends nothing is redrawn here, since UpdateStack1 hides the summary in
        ' that state.
        If glDraft.Over Then Return

        Dim g As New Grid
        ' Team color 1 is the same text color UpdateStack1 uses, so the prompt matches the
        ' summary.
        Dim color As Brush = New SolidColorBrush(GetTeamColor(glDraft.Order(glDraft.Pick), 1))
        mBorder.Child = g
        Dim stk1 As New StackPanel
        mBorder1.Child = stk1
        mBorder1.VerticalAlignment = VerticalAlignment.Center
        stk1.VerticalAlignment = VerticalAlignment.Center
        SetGrid(g, 1, 1, glSeasonW.ActualHeight / 35, "1")

        If Not bAI Then
            ' LastPicked indexes glBattersDB or glPitchersDB according to mBatting, which is why
            ' switching sides clears it before this runs.
            If glDraft.LastPicked > 0 Then
                Dim sText As String = ""
                If mBatting Then
                    sText = "Select: " + glBattersDB(glDraft.LastPicked).cName + " " + glBattersDB(glDraft.LastPicked).sName
                Else
                    sText = "Select: " + glPitchersDB(glDraft.LastPicked).cName + " " + glPitchersDB(glDraft.LastPicked).sName
                End If
                AddGridTB(g, sText, color, 0, 0, "CB", 12, 1, 1, "", "")
                stk1.Children.Add(AddButton("Confirm", "6", 60, 2, 0, True, False, False, True, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
                stk1.Children.Add(AddButton("Cancel", "6", 61, 3, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
            Else
                If glDraft.Teams(glDraft.Order(glDraft.Pick)).AI Then
                    stk1.Children.Add(AddButton("AI Pick", "6", 77, 2, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
                Else
                    stk1.Children.Add(AddButton("Skip Pick", "6", 62, 2, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
                End If
                stk1.Children.Add(AddButton("Roster", "6", 64, 2, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Starts an AI pick from the button. The top panel is redrawn in AI mode first, so its buttons
    ''' disappear before AIDraftPick runs.
    ''' </summary>
    Sub Draft_AIPick(sender As Object, e As RoutedEventArgs)

        e.handled = True
        ShowTopPanel(True)
        AIDraftPick()

    End Sub
    ''' <summary>
    ''' Draws the on-clock team's summary: logo, team name, and a header row of positions. Below the
    ''' header go a count row and a total row from OffPos and PitchPos, then a prompt row and a
    ''' button column that UpdateBorder fills.
    ''' </summary>
    Sub UpdateStack1(bAI As Boolean)

        Dim tc As Integer
        Dim pos(14, 1) As Integer

        Dim border As New Border
        Dim g As New Grid
        stk(1).Children.Clear()
        If glDraft.AutoFinish Then Return

        stk(1).Children.Add(border)
        border.Child = g
        border.HorizontalAlignment = HorizontalAlignment.Left
        border.Margin = New Thickness(3)

        With border
            .BorderBrush = New SolidColorBrush(GetTeamColor(glDraft.Order(glDraft.Pick), 3))
            .BorderThickness = New Thickness(3)
            .Background = New SolidColorBrush(GetTeamColor(glDraft.Order(glDraft.Pick), 2))
        End With

        Dim color As Brush = New SolidColorBrush(GetTeamColor(glDraft.Order(glDraft.Pick), 1))

        ' The grid has five rows and 18 columns. Column 0 is twice the standard width for the
        ' logo, columns 1 to 16 are each one fortieth of the window, and column 17 holds the pick
        ' buttons.
        SetGrid(g, 5, 18, 0, "111111111111111111")
        g.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 40 * 2)
        For i As Integer = 1 To 16
            g.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 40)
        Next
        g.ColumnDefinitions(17).Width = New GridLength(glSeasonW.ActualWidth / 18)

        tc = glDraft.Order(glDraft.Pick)
        Dim sLogo As String = fGetTeamLogo(tc, "")
        ' An empty logo name draws no logo. A file that cannot be loaded shows a message, and the
        ' rest of the summary is still drawn.
        If sLogo <> "" Then
            Try
                Dim logo As New BitmapImage(New Uri(glUserPath + "pictures\logos\" + sLogo))
                Dim l As New Image With {
                    .Source = logo,
                    .HorizontalAlignment = HorizontalAlignment.Center,
                    .VerticalAlignment = VerticalAlignment.Stretch,
                    .Margin = New Thickness(1),
                    .MaxHeight = glSeasonW.ActualHeight / 40 * 3
                }
                Grid.SetRowSpan(l, 5)
                g.Children.Add(l)
            Catch
                MsgBox("Picture file error: " + glUserPath + "pictures\logos\" + sLogo)
            End Try
        End If

        AddGridTB(g, glTeamsDB(tc).Name, color, 0, 1, "CB", 12, 1, 15, "", "")

        ' Label i lands in column i + 1, so C sits in column 2 and SP in column 12. The two empty
        ' labels leave columns 1 and 11 blank as spacers.
        Dim ary As String() = Split("*C*1B*2B*3B*SS*LF*CF*RF*DH**SP*LR*MR*SU*CL", "*")
        For i = 0 To 15
            AddGridTB(g, ary(i), color, 1, i + 1, "CB", 12, 1, 1, "", "")
        Next

        ' Position j (2 for C through 10 for DH) is drawn in column j, under its label. Row 2
        ' shows how many drafted players were counted there, and row 3 shows their summed value
        ' from UpdateDraftBatting.
        For i = 2 To 10
            AddGridTB(g, glDraft.Teams(tc).OffPos(i, 0), color, 2, i, "C", 12, 1, 1, "", "")
            AddGridTB(g, glDraft.Teams(tc).OffPos(i, 1), color, 3, i, "C", 12, 1, 1, "", "")
        Next
        ' Pitching slot i (1 for SP through 5 for CL) goes to column i + 11, under the SP to CL
        ' labels, with the count and summed value from UpdateDraftPitching.
        For i = 1 To 5
            AddGridTB(g, glDraft.Teams(tc).PitchPos(i, 0), color, 2, i + 11, "C", 12, 1, 1, "", "")
            AddGridTB(g, glDraft.Teams(tc).PitchPos(i, 1), color, 3, i + 11, "C", 12, 1, 1, "", "")
        Next

        If glDraft.Over Then border.Visibility = Visibility.Hidden

        ' New prompt and button borders replace the module fields on every draw, so later
        ' UpdateBorder calls write into this summary and not an earlier one.
        mBorder = New Border
        Grid.SetColumn(mBorder, 0)
        Grid.SetColumnSpan(mBorder, 15)
        Grid.SetRow(mBorder, 4)
        g.Children.Add(mBorder)
        mBorder1 = New Border
        Grid.SetColumn(mBorder1, 17)
        Grid.SetRowSpan(mBorder1, 99)
        g.Children.Add(mBorder1)
        UpdateBorder(bAI)

    End Sub
    ''' <summary>
    ''' Rebuilds the whole top panel and then the player grid. With bAI True, as during an AI pick,
    ''' the action buttons, filter buttons and grid refresh are skipped; only the round line and
    ''' team summary are redrawn.
    ''' </summary>
    Sub ShowTopPanel(Optional bAI As Boolean = False)

        With glSeasonW

            .g_Draft_Top.Children.Clear()
            If glDraft.AutoFinish Then Return

            .g_Draft_Left.Background = New SolidColorBrush(Colors.Black)
            .g_Draft_Left.Background.Opacity = 0.1
            .dg_Draft.Background = New SolidColorBrush(Colors.Black)
            .dg_Draft.Background.Opacity = 0.1

            ' The panel has two columns and three rows. Row 0 holds the round line across both
            ' columns. Row 1 holds the team summary in column 0, with the actions in column 1
            ' spanning down. Row 2 holds the filter buttons.
            SetGrid(.g_Draft_Top, 3, 2, 0, "62")
            .g_Draft_Top.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
            .g_Draft_Top.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
            .g_Draft_Top.RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / 35 * 4)
            .g_Draft_Top.RowDefinitions(0).Height = New GridLength(1, GridUnitType.Auto)
            .g_Draft_Top.RowDefinitions(1).Height = New GridLength(1, GridUnitType.Auto)
            .g_Draft_Top.RowDefinitions(2).Height = New GridLength(1, GridUnitType.Auto)
            .g_Draft.RowDefinitions(0).Height = New GridLength(1, GridUnitType.Auto)

            stk(0) = New StackPanel 'Round 
            Grid.SetColumnSpan(stk(0), 99)
            .g_Draft_Top.Children.Add(stk(0))
            stk(0).Orientation = Orientation.Horizontal
            UpdateStack0()

            ' The action container is created in every mode but stays empty in AI mode.
            stk(3) = New StackPanel
            Grid.SetColumn(stk(3), 1)
            Grid.SetRow(stk(3), 1)
            Grid.SetRowSpan(stk(3), 99)
            .g_Draft_Top.Children.Add(stk(3))
            If Not bAI Then UpdateStack3()

            stk(1) = New StackPanel
            stk(1).Orientation = Orientation.Horizontal
            Grid.SetRow(stk(1), 1)
            .g_Draft_Top.Children.Add(stk(1))
            stk(1).HorizontalAlignment = HorizontalAlignment.Left
            UpdateStack1(bAI)


            stk(2) = New StackPanel
            stk(2).Orientation = Orientation.Horizontal
            Grid.SetRow(stk(2), 2)
            .g_Draft_Top.Children.Add(stk(2))
            ' A stopped or finished draft collapses the filter row instead of filling it.
            If Not bAI Then
                If glDraft.Over Then
                    stk(2).Visibility = Visibility.Collapsed
                Else
                    UpdateStack2()
                End If
            End If

            ' AI mode leaves the grid as it was; the normal path re-renders it from
            ' glSplitStatsSort.
            If bAI Then Return

            If mBatting Then
                ShowDraftPlayersB()
            Else
                ShowDraftPlayersP()
            End If

        End With

        ' This runs after the grid render, which sets the grid visible, so a finished draft ends
        ' with the grid hidden.
        If glDraft.Over Then glSeasonW.dg_Draft.Visibility = Visibility.Collapsed

    End Sub
    ''' <summary>
    ''' Shows the roster of the team on the clock. It is the Roster button's counterpart to clicking
    ''' a name in the left panel.
    ''' </summary>
    Sub DraftRoster_Click(sender As Object, e As RoutedEventArgs)

        e.handled = True

        glData.Team = glDraft.Order(glDraft.Pick)
        DisplayDraftRoster()

    End Sub
    ''' <summary>
    ''' Adds a drafted batter to the on-clock team's position tallies. OffPos(j, 0) counts players,
    ''' OffPos(j, 1) sums their RealF_S(11, j) values, and OffPos(j, 2) counts players with a
    ''' fielding rating at j. This must run before MoveDraftOn advances the pick, because the team
    ''' is taken from the current slot.
    ''' </summary>
    Sub UpdateDraftBatting(iP As Integer)

        Dim t As Integer = glDraft.Order(glDraft.Pick)

        'Add roles
        For j As Integer = 2 To 9
            'add actual games played in real position
            If glBattersDB(iP).Stats.RealF_S(11, j) > 0 And glBattersDB(iP).DraftRole <> 110 Then
                ' Role 110 skips the fielding counts, so such a player adds only to the DH column.
                glDraft.Teams(t).OffPos(j, 0) += 1
                glDraft.Teams(t).OffPos(j, 1) += glBattersDB(iP).Stats.RealF_S(11, j)
            End If
            'add real position eligibility at any games played
            If glBattersDB(iP).Fielding(j).Def > 0 Then glDraft.Teams(t).OffPos(j, 2) += 1
        Next
        ' Role 10 comes from the DH filter (index 8 + 2). Its DH total is Real_S(18) scaled by the
        ' share of lineup games at DH. For example, 40 of 160 games gives 0.25, so a Real_S(18) of
        ' 600 adds 150.
        If glBattersDB(iP).DraftRole = 10 Then
            glDraft.Teams(t).OffPos(10, 0) += 1
            Dim pct As Single = glBattersDB(iP).Stats.LineupG(10, 0) / glBattersDB(iP).Stats.LineupG(0, 0)
            glDraft.Teams(t).OffPos(10, 1) += glBattersDB(iP).Stats.Real_S(18) * pct
        End If
        ' Role 110 adds the full Real_S(18) to the DH column, with no scaling.
        If glBattersDB(iP).DraftRole = 110 Then
            glDraft.Teams(t).OffPos(10, 0) += 1
            glDraft.Teams(t).OffPos(10, 1) += glBattersDB(iP).Stats.Real_S(18)
        End If

    End Sub
    ''' <summary>
    ''' Adds a drafted pitcher to the on-clock team's pitching tallies. PitchPos(0, 1) sums
    ''' Real_S(8) / 3 for every pitcher, slot 1 counts starters and sums Real_S(4), and one relief
    ''' slot receives the relief share from GetRIP. The relief slots follow the same bands as
    ''' filters 10 to 13 in GetDraftFilterP.
    ''' </summary>
    Sub UpdateDraftPitching(iP As Integer)

        Dim t As Integer = glDraft.Order(glDraft.Pick)

        glDraft.Teams(t).PitchPos(0, 1) += glPitchersDB(iP).Stats.Real_S(8) / 3
        If glPitchersDB(iP).Stats.Real_S(4) > 0 Then 'starts only
            glDraft.Teams(t).PitchPos(1, 0) += 1: glDraft.Teams(t).PitchPos(1, 1) += glPitchersDB(iP).Stats.Real_S(4)
        End If
        ' A closer goes to slot 5 whatever its ReliefBonus. Otherwise, bonus 0 to 4 goes to slot 2
        ' only with a Relief rating, 5 to 6 goes to slot 3, and 7 to 9 goes to slot 4. A bonus
        ' outside 0 to 9 adds to no relief slot.
        If glPitchersDB(iP).Closer Then
            glDraft.Teams(t).PitchPos(5, 0) += 1: glDraft.Teams(t).PitchPos(5, 1) += GetRIP(iP)
        Else
            Select Case glPitchersDB(iP).ReliefBonus
                Case 0 To 4
                    If glPitchersDB(iP).Relief > 0 Then glDraft.Teams(t).PitchPos(2, 0) += 1: glDraft.Teams(t).PitchPos(2, 1) += GetRIP(iP)
                Case 5 To 6
                    glDraft.Teams(t).PitchPos(3, 0) += 1: glDraft.Teams(t).PitchPos(3, 1) += GetRIP(iP)
                Case 7 To 9
                    glDraft.Teams(t).PitchPos(4, 0) += 1: glDraft.Teams(t).PitchPos(4, 1) += GetRIP(iP)
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Confirm button handler; it drafts the pending choice on the side currently shown.
    ''' </summary>
    Sub Draft_Select_Click(sender As Object, e As RoutedEventArgs)

        e.handled = True
        Draft_Select()

    End Sub

    ''' <summary>
    ''' Drafts the player in glDraft.LastPicked to the on-clock team. Bat 0 or 1 forces the batter
    ''' or pitcher table for this call, and any other value keeps mBatting. The old value is
    ''' restored before MoveDraftOn, so the list rebuilt there matches the screen. A linked record
    ''' on the other side (CrossPitcher or CrossBatter, 0 for none) goes to the same team and is
    ''' counted too.
    ''' </summary>
    Public Sub Draft_Select(Optional Bat As Integer = -1)

        ' The wait cursor is cleared only by MoveDraftOn, when it stops to redraw.
        Mouse.OverrideCursor = Cursors.Wait
        Dim bWasBatting As Boolean = mBatting
        If Bat = 0 Then mBatting = True Else If Bat = 1 Then mBatting = False

        Dim pickB As Integer = 0
        Dim pickP As Integer = 0

        'draft selected batter or picther
        If mBatting Then
            If glBattersDB(glDraft.LastPicked).Team Then glBattersDB(glDraft.LastPicked).Team = glBattersDB(glDraft.LastPicked).Team
            ' Team becomes the team index in the current slot, which removes the player from every
            ' later list, since both filters skip records with a nonzero Team.
            glBattersDB(glDraft.LastPicked).Team = glDraft.Order(glDraft.Pick)
            glBattersDB(glDraft.LastPicked).DraftRound = glDraft.Round
            glBattersDB(glDraft.LastPicked).DraftPick = glDraft.Pick
            glBattersDB(glDraft.LastPicked).DraftRole = glDraft.DraftRole
            UpdateDraftBatting(glDraft.LastPicked)
            pickB = glDraft.LastPicked
            ' The linked pitcher record, if any, is assigned to the same team, so it leaves the
            ' pitcher lists as well.
            pickP = glBattersDB(glDraft.LastPicked).CrossPitcher
            If pickP > 0 Then
                glPitchersDB(pickP).Team = glDraft.Order(glDraft.Pick)
                UpdateDraftPitching(pickP)
            End If
        Else
            If glPitchersDB(glDraft.LastPicked).Team Then glPitchersDB(glDraft.LastPicked).Team = glPitchersDB(glDraft.LastPicked).Team
            glPitchersDB(glDraft.LastPicked).Team = glDraft.Order(glDraft.Pick)
            glPitchersDB(glDraft.LastPicked).DraftRole = glDraft.DraftRole
            UpdateDraftPitching(glDraft.LastPicked)
            ' pickP holds a batter index here. It is copied to pickB, and the batter record gets
            ' the same team, round, pick and role as the pitcher.
            pickP = glPitchersDB(glDraft.LastPicked).CrossBatter
            If pickP > 0 Then
                pickB = pickP
                glBattersDB(pickB).DraftRole = glDraft.DraftRole
                glBattersDB(pickP).Team = glDraft.Order(glDraft.Pick)
                glBattersDB(pickP).DraftRound = glDraft.Round
                glBattersDB(pickP).DraftPick = glDraft.Pick
                UpdateDraftBatting(pickP)
            End If
        End If

        ' if single player, remove unused side
        If glDraft.SinglePlayer = 1 Then
            ' The picked record's UIDS finds the player's other records; a pitcher may have no batter record.
            Dim sUIDS As String = If(mBatting, glBattersDB(glDraft.LastPicked).UIDS, glPitchersDB(glDraft.LastPicked).UIDS)
            ' Every other still-undrafted batter with the same UIDS gets Team -1, and so does its
            ' linked pitcher. Since -1 is nonzero, the filters drop these records without
            ' assigning them to any team.
            For i As Integer = 1 To glBattersDB.Count - 1
                If glBattersDB(i).UIDS = sUIDS Then
                    If glBattersDB(i).Team = 0 Then
                        glBattersDB(i).Team = -1
                        If glBattersDB(i).CrossPitcher > 0 Then
                            glPitchersDB(glBattersDB(i).CrossPitcher).Team = -1
                        End If
                    End If
                End If
            Next
            ' The same applies to pitcher records. The picked record and its linked record already
            ' carry a team, so they are not changed.
            For i As Integer = 1 To glPitchersDB.Count - 1
                If glPitchersDB(i).UIDS = sUIDS And glPitchersDB(i).Team = 0 Then glPitchersDB(i).Team = -1
            Next
        End If

        ' Restores the side that was on screen before a forced Bat value.
        mBatting = bWasBatting
        MoveDraftOn()

    End Sub
    ''' <summary>
    ''' Advances to the next slot and decides whether to stop for the screen or run the next AI
    ''' pick. At the end of a round the draft ends if every team skipped or the last round is done;
    ''' otherwise the round number grows and SetRoundOrder reorders the slots. It stops for a human
    ''' team, at a round end unless an automatic finish runs without Auto, or when StopAI is set
    ''' outside the automatic modes.
    ''' </summary>
    Sub MoveDraftOn()

        glDraft.Pick += 1
        Dim bShow As Boolean
        ' Clearing the pending choice here keeps a stale index from carrying over to the next
        ' team.
        glDraft.LastPicked = 0

        'make sure draft not over because loops and rounds are all used
        bShow = False
        ' A pick past the last slot means the round is finished; slots run from 1 to
        ' glTeamsDB.Count - 1.
        If glDraft.Pick > glTeamsDB.Count - 1 Then
            If glDraft.AutoFinish And Not glDraft.Auto Then
                glData.InputTB.Text = "End of Round " + Format(glDraft.Round, "")
                glData.InputTB.Refresh()
            End If
            'if no one picked, end draft
            If glDraft.Skipped = glTeamsDB.Count - 1 Then
                glDraft.Pick = 1
                glDraft.Over = True
                bShow = True
            End If
            glDraft.Skipped = 0
            'if we have been through number of rounds we are supposed to, end draft
            If glDraft.Round = glDraft.MaxRounds Then
                glDraft.Pick = 1
                glDraft.Over = True
                bShow = True
            End If
            If Not glDraft.Over Then
                glDraft.Pick = 1
                glDraft.Round += 1
                SetRoundOrder()
            End If
            ' An automatic finish without Auto carries on across round ends; any other mode stops
            ' to show the new round.
            If Not glDraft.AutoFinish Or glDraft.Auto Then bShow = True
        End If

        'if draft is not over, check to see if on team is AI
        If Not glDraft.Over Then
            ' A human team on the clock always stops the run, so the user can pick.
            If Not glDraft.Teams(glDraft.Order(glDraft.Pick)).AI Then bShow = True
        End If
        'auto pick - check for stop draft after AI
        If glDraft.StopAI And Not glDraft.Auto And Not glDraft.AutoFinish Then bShow = True

        If bShow Then
            ' Stopping under Auto clears AutoFinish. The panels draw nothing while AutoFinish is
            ' set, so this makes them appear again.
            If glDraft.Auto Then glDraft.AutoFinish = False
            If Not glDraft.Over Then
                If mBatting Then
                    GetDraftFilterB()
                Else
                    GetDraftFilterP()
                End If
            End If
            ShowLeftPanel()
            ShowTopPanel()
            Mouse.OverrideCursor = Nothing
            Return
        Else
            ' For an AI team next, the left panel shows the new slot, and the top panel is redrawn
            ' in AI mode only outside automatic runs. Then AIDraftPick chooses for the team on the
            ' clock.
            ShowLeftPanel()
            If Not glDraft.Auto And Not glDraft.AutoFinish Then ShowTopPanel(True)
            AIDraftPick()
        End If

    End Sub
    ''' <summary>
    ''' Sets the slot order for a new round; MoveDraftOn calls it after raising Round. Type 1
    ''' reverses the previous order every round. Type 2 reverses it on even rounds, and on odd
    ''' rounds resets it to 1, 2, ..., n and then makes n random swaps. Any other type keeps the
    ''' order.
    ''' </summary>
    Public Sub SetRoundOrder()

        Select Case glDraft.Type
            Case 1 'linear order
                'reverse order
                Dim ary(glTeamsDB.Count - 1) As Integer
                For i As Integer = 1 To glTeamsDB.Count - 1
                    ary(i) = glDraft.Order(i)
                Next
                For i As Integer = 1 To glTeamsDB.Count - 1
                    glDraft.Order(i) = ary(glTeamsDB.Count - i)
                Next
            Case 2 'snake style
                If glDraft.Round Mod 2 = 0 Then
                    'reverse order
                    Dim ary(glTeamsDB.Count - 1) As Integer
                    For i As Integer = 1 To glTeamsDB.Count - 1
                        ary(i) = glDraft.Order(i)
                    Next
                    For i As Integer = 1 To glTeamsDB.Count - 1
                        glDraft.Order(i) = ary(glTeamsDB.Count - i)
                    Next
                Else
                    'random order by doing random switching
                    For i As Integer = 1 To glTeamsDB.Count - 1
                        glDraft.Order(i) = i
                    Next
                    For j As Integer = 1 To glTeamsDB.Count - 1
                        ' Each swap exchanges two slots chosen by fRand; a swap of a slot with
                        ' itself changes nothing.
                        Dim r1 As Integer = fRand(glTeamsDB.Count - 1)
                        Dim r2 As Integer = fRand(glTeamsDB.Count - 1)
                        Dim temp As Integer = 0
                        temp = glDraft.Order(r1)
                        glDraft.Order(r1) = glDraft.Order(r2)
                        glDraft.Order(r2) = temp
                    Next
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Drops the pending choice and redraws the prompt, which brings back the AI Pick or Skip Pick
    ''' and Roster buttons.
    ''' </summary>
    Sub DraftCancel_Select(sender As Object, e As RoutedEventArgs)

        e.handled = True
        glDraft.LastPicked = 0
        UpdateBorder(False)

    End Sub
    ''' <summary>
    ''' Chooses the player on the double-clicked row for a human team on the clock. Table row k was
    ''' built from glSplitStatsSort(k + 1), so the row's place in the table, not on screen, gives
    ''' the player. Filters 0 to 13 (C to CL) give the roles 2 to 15 that Draft_AI uses; L/R, FB
    ''' and GB are no role.
    ''' </summary>
    Private Sub DraftGrid_DoubleClick(sender As Object, e As MouseButtonEventArgs)

        If glDraft.Over Or glDraft.Teams(glDraft.Order(glDraft.Pick)).AI Then Return
        Dim R As DataRowView = TryCast(glSeasonW.dg_Draft.SelectedItem, DataRowView)
        If R Is Nothing Then Return
        glDraft.LastPicked = glSplitStatsSort(R.Row.Table.Rows.IndexOf(R.Row) + 1)
        glDraft.DraftRole = If(mFilter < 14, mFilter + 2, 0)
        ' Redraws only the prompt area, showing the chosen name with Confirm and Cancel; nothing
        ' is drafted until Confirm.
        UpdateBorder(False)

    End Sub
    ''' <summary>
    ''' Skips the on-clock slot. The count feeds the end-of-round test in MoveDraftOn, where a round
    ''' skipped by every team ends the draft.
    ''' </summary>
    Sub DraftSkip_Select(sender As Object, e As RoutedEventArgs)

        glDraft.Skipped += 1
        MoveDraftOn()

    End Sub

    ''' <summary>
    ''' Switches the filter from a button tag. Crossing between batters (0 to 8) and pitchers (9 to
    ''' 16) clears the pending choice and resets the sort to that side's default, while staying on
    ''' one side keeps the current sort. The filter buttons are then redrawn and the list is rebuilt
    ''' and rendered.
    ''' </summary>
    Sub Draft_Filter(sender As Object, e As RoutedEventArgs)

        Dim tag As Object = CType(sender, FrameworkElement).Tag
        Dim bOldBat As Boolean = mBatting

        mFilter = Val(tag)
        mBatting = mFilter < 9

        If mBatting = bOldBat Then
        Else
            ' A pending choice indexes the table just left, so it is dropped as Cancel does.
            glDraft.LastPicked = 0
            UpdateBorder(False)
            If mBatting Then
                glRep.Sort = 888
            Else
                ' Pitcher defaults: -2 orders starters by Start and then StartBonus, and -4 orders
                ' the rest by ReliefBonus and then Relief, highest first in both cases.
                Select Case mFilter
                Case 9
                    glRep.Sort = -2
                Case Else
                    glRep.Sort = -4
                End Select
            End If
        End If

        ' Redraws the buttons so the highlight follows mFilter; it writes into the stk(2) created
        ' by the last ShowTopPanel.
        UpdateStack2()

        If mBatting Then
            GetDraftFilterB()
            ShowDraftPlayersB()
        Else
            GetDraftFilterP()
            ShowDraftPlayersP()
        End If


    End Sub
    ''' <summary>
    ''' Fills glSplitStatsSort, from index 1, with undrafted batters for the current filter and
    ''' sorts them. Filters 0 to 7 keep batters with a fielding rating at position mFilter + 2, and
    ''' filter 8 keeps batters with DH lineup games. Passing iFilter sets the filter and sort -11
    ''' for this call only. Both are restored afterwards, so the list comes out filtered and sorted
    ''' that way while the screen state is unchanged.
    ''' </summary>
    Sub GetDraftFilterB(Optional iFilter As Integer = -1)

        Dim fOld, sOld As Integer
        fOld = mFilter
        sOld = glRep.Sort

        If iFilter > -1 Then
            mFilter = iFilter
            glRep.Sort = -11
        End If
        ' Slot 0 stays unused, and each match grows the array by one with ReDim Preserve.
        ReDim glSplitStatsSort(0)
        Dim iMax As Integer = 0
        Dim iPos As Integer = 0

        Select Case mFilter
            Case 0 To 10
                iPos = mFilter + 2
                'position players
                For i As Integer = 1 To glBattersDB.Count - 1
                    If glBattersDB(i).Team <> 0 Then Continue For
                    If iPos = 10 Then
                        If glBattersDB(i).Stats.LineupG(10, 0) > 0 Then
                            iMax += 1
                            ReDim Preserve glSplitStatsSort(iMax)
                            glSplitStatsSort(iMax) = i
                        End If
                    Else
                        If glBattersDB(i).Fielding(iPos).Def > 0 Then
                            iMax += 1
                            ReDim Preserve glSplitStatsSort(iMax)
                            glSplitStatsSort(iMax) = i
                        End If
                    End If
                Next
                SortDraftB()
            ' Any other filter leaves only slot 0, so the grid shows no rows.
            Case Else
        End Select

        mFilter = fOld
        glRep.Sort = sOld

    End Sub
    ''' <summary>
    ''' Pitcher counterpart of GetDraftFilterB. It skips any pitcher with a nonzero Team, including
    ''' -1, and tests the role for the current filter; filters outside 9 to 16 match nothing. With
    ''' iFilter, sort 4 is used for starters and 1000 (GetRIP) for other filters, and the old filter
    ''' and sort are restored after sorting.
    ''' </summary>
    Public Sub GetDraftFilterP(Optional iFilter As Integer = -1)

        Dim fOld, sOld As Integer
        fOld = mFilter
        sOld = glRep.Sort

        If iFilter > -1 Then
            mFilter = iFilter
            If mFilter = 9 Then
                glRep.Sort = 4
            Else
                glRep.Sort = 1000
            End If
        End If

        ReDim glSplitStatsSort(0)
        Dim iMax As Integer = 0
        Dim iPos As Integer = 0

        'pitchers
        For i As Integer = 1 To glPitchersDB.Count - 1
            If glPitchersDB(i).Team Then Continue For
            Dim ok As Boolean = False
            ' The role bands match UpdateDraftPitching: 10 takes a Relief rating with a bonus
            ' under 5, 11 takes bonus 5 or 6, 12 takes bonus 7 and up excluding closers, 13 takes
            ' closers, and 14 takes a nonzero RRLL.
            Select Case mFilter
            Case 9
                ok = glPitchersDB(i).Start > 0
            Case 10
                ok = glPitchersDB(i).Relief > 0 And glPitchersDB(i).ReliefBonus < 5
            Case 11
                ok = glPitchersDB(i).ReliefBonus > 4 And glPitchersDB(i).ReliefBonus < 7
            Case 12
                ok = glPitchersDB(i).ReliefBonus > 6 And Not glPitchersDB(i).closer
            Case 13
                ok = glPitchersDB(i).Closer
            Case 14
                ok = glPitchersDB(i).RRLL > 0
            ' Filters 16 and 15 keep a pitcher when any of rows 1 to 6 of Matrix holds the given
            ' text, in column 6 or column 4 respectively.
            Case 16
                For j As Integer = 1 To 6
                    If glPitchersDB(i).Matrix(j, 6) = "2b" Then
                        ok = True
                        Exit For
                    End If
                Next
            Case 15
                For j As Integer = 1 To 6
                    If glPitchersDB(i).Matrix(j, 4) = "c6" Then
                        ok = True
                        Exit For
                    End If
                Next
            End Select

            If ok Then
                iMax += 1
                ReDim Preserve glSplitStatsSort(iMax)
                glSplitStatsSort(iMax) = i
            End If
        Next

        SortDraftP()
        mFilter = fOld
        glRep.Sort = sOld

    End Sub
    ''' <summary>
    ''' Relief share of innings: Real_S(8) / 3 less Real_S(4) times the Start rating, floored at 0
    ''' and rounded to a whole number by the Integer result. For example, 300 / 3 = 100, minus 10 *
    ''' 5 = 50, gives 50; with 10 * 12 = 120 the result is 0.
    ''' </summary>
    Public Function GetRIP(iP As Integer) As Integer

        With glPitchersDB(iP)
            GetRIP = .Stats.Real_S(8) / 3
            Dim reg = CInt(.Stats.Real_S(4))
            Dim start = .Start
            Dim value = reg * start
            GetRIP = GetRIP - value
            If GetRIP < 0 Then GetRIP = 0
        End With

    End Function
    ''' <summary>
    ''' Bubble sort of glSplitStatsSort by glRep.Sort. Each pass swaps neighbours when chg marks
    ''' them as out of order, and passes repeat until one makes no swap. With fewer than two entries
    ''' the loop body never runs and the sort ends at once. An unknown sort code swaps nothing and
    ''' leaves the order unchanged.
    ''' </summary>
    Sub SortDraftP()

        Dim inOrder As Boolean = False

        Do

            inOrder = True
            For i As Integer = 1 To UBound(glSplitStatsSort) - 1
                Dim chg As Boolean = False

                Select Case glRep.Sort
                    Case 1000
                        ' Code 1000 orders by GetRIP, largest relief share first.
                        Dim v1 As Integer = GetRIP(glSplitStatsSort(i))
                        Dim v2 As Integer = GetRIP(glSplitStatsSort(i + 1))
                        If v1 < v2 Then chg = True

                    Case 555 'sort by age
                        If glPitchersDB(glSplitStatsSort(i)).Age > glPitchersDB(glSplitStatsSort(i + 1)).Age Then chg = True

                    Case 996 'sort by pool rank
                        If glPitchersDB(glSplitStatsSort(i)).PoolRank > glPitchersDB(glSplitStatsSort(i + 1)).PoolRank Then chg = True

                    Case 997 'sort by PV
                        If glPitchersDB(glSplitStatsSort(i)).PV > glPitchersDB(glSplitStatsSort(i + 1)).PV Then chg = True

                    Case 998 'sort by WAR
                        If glPitchersDB(glSplitStatsSort(i)).WAR < glPitchersDB(glSplitStatsSort(i + 1)).WAR Then chg = True

                    Case 222 'sort by year
                        If glPitchersDB(glSplitStatsSort(i)).Year > glPitchersDB(glSplitStatsSort(i + 1)).Year Then chg = True
                        If glPitchersDB(glSplitStatsSort(i)).Year = glPitchersDB(glSplitStatsSort(i + 1)).Year Then
                            If glPitchersDB(glSplitStatsSort(i)).sName + glPitchersDB(glSplitStatsSort(i)).cName > glPitchersDB(glSplitStatsSort(i + 1)).sName + glPitchersDB(glSplitStatsSort(i + 1)).cName Then
                                chg = True
                            End If
                        End If

                    Case -1 'sort by throws
                        If glPitchersDB(glSplitStatsSort(i)).Throws < glPitchersDB(glSplitStatsSort(i + 1)).Throws Then chg = True

                    Case -2, -3 'sort by start
                        If glPitchersDB(glSplitStatsSort(i)).Start < glPitchersDB(glSplitStatsSort(i + 1)).Start Then chg = True
                        If glPitchersDB(glSplitStatsSort(i)).Start = glPitchersDB(glSplitStatsSort(i + 1)).Start Then
                            If glPitchersDB(glSplitStatsSort(i)).StartBonus < glPitchersDB(glSplitStatsSort(i + 1)).StartBonus Then
                                chg = True
                            End If
                        End If

                    Case -4, -5 'sort by relief order
                        If glPitchersDB(glSplitStatsSort(i)).ReliefBonus < glPitchersDB(glSplitStatsSort(i + 1)).ReliefBonus Then chg = True
                        If glPitchersDB(glSplitStatsSort(i)).ReliefBonus = glPitchersDB(glSplitStatsSort(i + 1)).ReliefBonus Then
                            If glPitchersDB(glSplitStatsSort(i)).Relief < glPitchersDB(glSplitStatsSort(i + 1)).Relief Then
                                chg = True
                            End If
                        End If

                    Case 0 'alphabetically
                        If glPitchersDB(glSplitStatsSort(i)).sName + glPitchersDB(glSplitStatsSort(i)).cName > glPitchersDB(glSplitStatsSort(i + 1)).sName + glPitchersDB(glSplitStatsSort(i + 1)).cName Then chg = True
                        If glPitchersDB(glSplitStatsSort(i)).sName + glPitchersDB(glSplitStatsSort(i)).cName = glPitchersDB(glSplitStatsSort(i + 1)).sName + glPitchersDB(glSplitStatsSort(i + 1)).cName Then
                            If glPitchersDB(glSplitStatsSort(i)).Year > glPitchersDB(glSplitStatsSort(i + 1)).Year Then chg = True
                        End If

                    ' Codes 1 to 23, 26 and 28 index Stats.Real_S directly and put larger values
                    ' first; the next case puts smaller values first.
                    Case 1 To 23, 26, 28 'high value sorts
                        If glPitchersDB(glSplitStatsSort(i)).Stats.Real_S(glRep.Sort) < glPitchersDB(glSplitStatsSort(i + 1)).Stats.Real_S(glRep.Sort) Then chg = True

                    Case 24, 25, 27, 33, 34, 35 'low value sorts
                        If glPitchersDB(glSplitStatsSort(i)).Stats.Real_S(glRep.Sort) > glPitchersDB(glSplitStatsSort(i + 1)).Stats.Real_S(glRep.Sort) Then chg = True

                End Select

                If chg Then
                    Dim temp As Integer = glSplitStatsSort(i)
                    glSplitStatsSort(i) = glSplitStatsSort(i + 1)
                    glSplitStatsSort(i + 1) = temp
                    inOrder = False
                End If

            Next

        Loop Until inOrder

    End Sub
    ''' <summary>
    ''' Re-sorts the current list by glRep.Sort and re-renders it for the side on screen.
    ''' </summary>
    Sub SortDraft()

        If mBatting Then
            SortDraftB()
            ShowDraftPlayersB()
        Else
            SortDraftP()
            ShowDraftPlayersP()
        End If

    End Sub
    ''' <summary>
    ''' Batter version of the bubble sort. Codes below 0 sort by RealF_S(-code, position), largest
    ''' first; for example, -11 reads RealF_S(11, mFilter + 2).
    ''' </summary>
    Sub SortDraftB()

        Dim inOrder As Boolean = False

        Do

            inOrder = True
            For i As Integer = 1 To UBound(glSplitStatsSort) - 1
                Dim chg As Boolean = False

                ' The DH filter has no fielding position, so the defense sort 888 is replaced with
                ' 2. The change to glRep.Sort lasts unless the caller restores it, as
                ' GetDraftFilterB does.
                If mFilter = 8 And glRep.Sort = 888 Then glRep.Sort = 2
                Select Case glRep.Sort
                    Case Is < 0 'sort by games at position
                        ' The DH filter (8) sorts by lineup games at DH instead of a fielding
                        ' column.
                        If mFilter = 8 Then
                            If glBattersDB(glSplitStatsSort(i)).Stats.LineupG(10, 0) < glBattersDB(glSplitStatsSort(i + 1)).Stats.LineupG(10, 0) Then chg = True
                        Else
                            If glBattersDB(glSplitStatsSort(i)).Stats.RealF_S(-glRep.Sort, mFilter + 2) < glBattersDB(glSplitStatsSort(i + 1)).Stats.RealF_S(-glRep.Sort, mFilter + 2) Then chg = True
                        End If

                    Case 333 'sort by # times reached base
                        If glBattersDB(glSplitStatsSort(i)).Stats.Real_S(26) < glBattersDB(glSplitStatsSort(i + 1)).Stats.Real_S(26) Then
                            chg = True
                        End If

                    Case 555 'sort by age
                        If glBattersDB(glSplitStatsSort(i)).Age > glBattersDB(glSplitStatsSort(i + 1)).Age Then chg = True

                    Case 222 'sort by year
                        If glBattersDB(glSplitStatsSort(i)).Year > glBattersDB(glSplitStatsSort(i + 1)).Year Then chg = True
                        If glBattersDB(glSplitStatsSort(i)).Year = glBattersDB(glSplitStatsSort(i + 1)).Year Then
                            If glBattersDB(glSplitStatsSort(i)).sName + glBattersDB(glSplitStatsSort(i)).cName > glBattersDB(glSplitStatsSort(i + 1)).sName + glBattersDB(glSplitStatsSort(i + 1)).cName Then
                                chg = True
                            End If
                        End If


                    Case 0 'alphabetically
                        If glBattersDB(glSplitStatsSort(i)).sName + glBattersDB(glSplitStatsSort(i)).cName > glBattersDB(glSplitStatsSort(i + 1)).sName + glBattersDB(glSplitStatsSort(i + 1)).cName Then chg = True
                        If glBattersDB(glSplitStatsSort(i)).sName + glBattersDB(glSplitStatsSort(i)).cName = glBattersDB(glSplitStatsSort(i + 1)).sName + glBattersDB(glSplitStatsSort(i + 1)).cName Then
                            If glBattersDB(glSplitStatsSort(i)).Year > glBattersDB(glSplitStatsSort(i + 1)).Year Then chg = True
                        End If

                    ' Codes 1 to 50 index Stats.Real_S, larger values first.
                    Case 1 To 50 'high value sorts
                        If glBattersDB(glSplitStatsSort(i)).Stats.Real_S(glRep.Sort) < glBattersDB(glSplitStatsSort(i + 1)).Stats.Real_S(glRep.Sort) Then chg = True

                    Case 666 'sort by bats (switch first, then right, then left)
                        Dim v1, v2 As Integer
                        v1 = glBattersDB(glSplitStatsSort(i)).Bats
                        If v1 = 3 Then v1 = 0
                        v2 = glBattersDB(glSplitStatsSort(i + 1)).Bats
                        If v2 = 3 Then v2 = 0
                        If v1 > v2 Then chg = True

                    Case 777 'sort by speed
                        If glBattersDB(glSplitStatsSort(i)).Speed < glBattersDB(glSplitStatsSort(i + 1)).Speed Then chg = True

                    Case 997 'sort by PV
                        If glBattersDB(glSplitStatsSort(i)).PV(mFilter + 2) < glBattersDB(glSplitStatsSort(i + 1)).PV(mFilter + 2) Then chg = True

                    Case 998 'sort by WAR
                        If glBattersDB(glSplitStatsSort(i)).WAR < glBattersDB(glSplitStatsSort(i + 1)).WAR Then chg = True

                    Case 996 'sort by pool rank
                        If glBattersDB(glSplitStatsSort(i)).PoolRank > glBattersDB(glSplitStatsSort(i + 1)).PoolRank Then chg = True

                    ' Score is Def * 1000, or (6 - Def) * 1000 for C and the three outfield
                    ' filters, plus (6 - Arm) * 100, plus 66 - FError; lower scores come first. A
                    ' shortstop with Def 1, Arm 0, FError 20 scores 1000 + 600 + 46 = 1646, and
                    ' leads one with Def 2, Arm 0, FError 30 at 2636.
                    Case 888 'sort by defense

                        Dim s1, s2 As Integer

                        s1 = glBattersDB(glSplitStatsSort(i)).Fielding(mFilter + 2).Def * 1000
                        Select Case mFilter
                            Case 0, 5 To 7
                                s1 = (6 - glBattersDB(glSplitStatsSort(i)).Fielding(mFilter + 2).Def) * 1000
                        End Select
                        s1 += (6 - glBattersDB(glSplitStatsSort(i)).Fielding(mFilter + 2).Arm) * 100
                        s1 += 66 - glBattersDB(glSplitStatsSort(i)).Fielding(mFilter + 2).FError

                        s2 = glBattersDB(glSplitStatsSort(i + 1)).Fielding(mFilter + 2).Def * 1000
                        Select Case mFilter
                            Case 0, 5 To 7
                                s2 = (6 - glBattersDB(glSplitStatsSort(i + 1)).Fielding(mFilter + 2).Def) * 1000
                        End Select
                        s2 += (6 - glBattersDB(glSplitStatsSort(i + 1)).Fielding(mFilter + 2).Arm) * 100
                        s2 += 66 - glBattersDB(glSplitStatsSort(i + 1)).Fielding(mFilter + 2).FError

                        If s2 < s1 Then chg = True

                End Select

                If chg Then
                    Dim temp As Integer = glSplitStatsSort(i)
                    glSplitStatsSort(i) = glSplitStatsSort(i + 1)
                    glSplitStatsSort(i + 1) = temp
                    inOrder = False
                End If

            Next

        Loop Until inOrder

    End Sub

    ''' <summary>
    ''' Renders glSplitStatsSort as the batter grid. A DataTable gets 23 columns. Each row is built
    ''' as one colon-joined string and split back into cells, and a DataGridTextColumn is bound to
    ''' each column. glData.ColSort records each column's sort code, so the column whose code equals
    ''' glRep.Sort is drawn bold.
    ''' </summary>
    Sub ShowDraftPlayersB()

        Dim maxcols As Integer = 0

        Dim DT As New DataTable("Stats")
        Dim dc As DataColumn
        dc = New DataColumn()
        dc.DataType = GetType(String)
        DT.Columns.Add(dc)
        dc = New DataColumn()
        dc.DataType = GetType(String)
        DT.Columns.Add(dc)

        ' The header list without YEAR drives the data column types; the second list below, with
        ' YEAR first, gives the 23 headers in grid order.
        Dim ary As String() = Split("PLAYER*AGE*BATS*SPD*GS*G*AB*R*H*HR*SB*CS*BA*OBP*SLG*OPS*WAR*PV*Rnk**FLD*POS", "*")
        For k As Integer = 1 To UBound(ary)
            dc = New DataColumn()
            Select Case k
                Case 0 To 3, 19 To 22
                    dc.DataType = GetType(String)
                Case Else
                    dc.DataType = GetType(Single)
            End Select
            DT.Columns.Add(dc)
        Next

        ary = Split("YEAR*PLAYER*AGE*BATS*SPD*GS*G*AB*R*H*HR*SB*CS*BA*OBP*SLG*OPS*WAR*PV*Rnk**FLD*POS", "*")
        maxcols = DT.Columns.Count

        Dim cform(maxcols) As String
        ReDim glData.ColSort(maxcols)
        glData.ColSort(0) = 222


        Dim s As String = ""
        ' The string is read three characters at a time, giving 21 codes for columns 2 to 22. Val
        ' turns them into 555, 666, 777, -11, -1, 2 and so on, and each code selects a case below;
        ' for example, 555 gives the age for AGE and 888 gives the fielding text for FLD.
        Dim s2 As String = "555666777-11-01002003004007009010019020021025998997996111888999"

        For i As Integer = 1 To glSplitStatsSort.Count - 1
            Dim batter As c_BattersDB = glBattersDB(glSplitStatsSort(i))
            s = Format(batter.Year, "")
            Dim name = batter.sName + ", " + batter.cName
            s += ":" + name
            ' Len(s2) / 3 is 21 here, so a code added to s2 needs a matching header and data
            ' column.
            For g As Integer = 1 To Len(s2) / 3
                Dim tc As Double = Val(Mid(s2, 1 + (g - 1) * 3, 3))
                glData.ColSort(g + 1) = tc
                Dim sStat As String = ""
                Select Case tc
                    ' Negative codes read RealF_S(-code, filter position), so -11 and -1 give rows
                    ' 11 and 1 for that position. On the DH filter both show DH lineup games.
                    Case Is < 0
                        If mFilter = 8 Then
                            sStat = Format(batter.Stats.LineupG(10, 0), "") 'report dh games in abs
                        Else
                            sStat = Format(batter.Stats.RealF_S(-tc, mFilter + 2), "")
                        End If
                        cform(g + 1) = "######0"
                    Case 1 To 18
                        sStat = Format(batter.Stats.Real_S(tc), "")
                        cform(g + 1) = "######0"
                    Case 19 To 25
                        sStat = Format(batter.Stats.Real_S(tc), "####.000")
                        cform(g + 1) = "####.000"
                    Case 111
                        sStat = ""
                    Case 333
                        sStat = Format(batter.Stats.Real_S(26), "####.000")
                        cform(g + 1) = "####.000"
                    Case 555
                        sStat = Format(batter.Age, "####0")
                        cform(g + 1) = "#0"
                    Case 666
                        sStat = "R"
                        If batter.Bats = 2 Then sStat = "L"
                        If batter.Bats = 3 Then sStat = "S"
                    Case 777
                        sStat = Format(batter.Speed, "") + batter.Steal + Format(batter.Jump, "")
                    Case 888
                        If mFilter = 8 Then
                            sStat = ""
                            Exit Select
                        End If
                        ' The fielding text is Def, then Arm in parentheses for C and the outfield
                        ' filters (a negative arm shows as 0*) or a dash otherwise, then FError;
                        ' for example, "3 (2) 11".
                        sStat = Format(batter.Fielding(mFilter + 2).Def, "")
                        Select Case mFilter
                        Case 0, 5 To 7
                            If batter.Fielding(mFilter + 2).Arm < 0 Then
                                sStat += " (0*) "
                            Else
                                sStat += " (" + Format(batter.Fielding(mFilter + 2).Arm, "") + ") "
                            End If
                        Case Else
                            sStat += " - "
                        End Select
                        sStat += Format(batter.Fielding(mFilter + 2).FError, "")
                    Case 997
                        sStat = Format(batter.PV(mFilter + 2), "####.000")
                        cform(g + 1) = "#.000"
                    Case 998
                        sStat = Format(batter.WAR, "####0.0")
                        cform(g + 1) = "#0.0"
                    Case 996
                        sStat = Format(batter.PoolRank, "####0")
                        cform(g + 1) = "####0"
                    ' POS lists the other positions 1 to 9 where the batter has a rating, each
                    ' with RealF_S(1, j) and the rating in brackets, as in "1B 42 [2], LF 10 [3]".
                    ' DH games follow unless DH is the current filter.
                    Case 999
                        sStat = ""
                        For j As Integer = 1 To 9
                            If j = mFilter + 2 Then Continue For
                            If batter.Fielding(j).Def > 0 Then
                                If sStat <> "" Then sStat += ", "
                                sStat += Trim(Mid("P C 1B2B3BSSLFCFRF", 1 + (j - 1) * 2, 2))
                                sStat += " " + Format(batter.Stats.RealF_S(1, j), "")
                                sStat += " [" + Format(batter.Fielding(j).Def, "") + "]"
                            End If
                        Next
                        If batter.Stats.LineupG(10, 0) > 0 And mFilter <> 8 Then
                            If sStat <> "" Then sStat += ", "
                            sStat += "DH " + Format(batter.Stats.LineupG(10, 0), "")
                        End If
                End Select
                s += ":" + sStat
            Next

            Dim row As DataRow = DT.NewRow()
            ' Splitting on ":" puts the year at index 0, the name at 1 and each code's text after.
            ' Columns 1, 3, 4 and 20 onward stay text, and the others go through Val, so a blank
            ' stat becomes 0.
            Dim [ParamArray]() As String = Split(s, ":")
            For j As Integer = 0 To UBound([ParamArray])
                Select Case j
                    Case 1, 3 To 4, 20 To 23
                        row(j) = [ParamArray](j)
                    Case Else
                        row(j) = Val([ParamArray](j))
                End Select
            Next
            DT.Rows.Add(row)

            batter = Nothing

        Next

        With glSeasonW.dg_Draft

            ' Columns are rebuilt on every render, since the pitcher grid uses a different set.
            .Columns.Clear()
            .SnapsToDevicePixels = True

            For k As Integer = 0 To maxcols - 1
                Dim bdata As New DataGridTextColumn
                bdata.Header = ary(k)

                Dim bind As New Binding(DT.Columns(k).ColumnName)
                bdata.Binding = bind
                bdata.FontSize = GetFontSize(11, False)

                Select Case k

                    ' The name, FLD and POS columns are left aligned; POS is the widest and is set
                    ' in smaller italic text.
                    Case 1, 21, 22
                        bdata.HeaderStyle = .FindResource("ColumnHeaderLeft")
                        bdata.Width = glSeasonW.ActualWidth / 10
                        If k = 21 Then bdata.Width = glSeasonW.ActualWidth / 22
                        If k = 22 Then
                            bdata.Width = glSeasonW.ActualWidth / 5
                            bdata.FontSize = GetFontSize(10, False)
                            bdata.FontStyle = FontStyles.Italic
                        End If
                        bdata.CellStyle = .FindResource("LeftCellStyle")
                    Case 20
                        bdata.Width = glSeasonW.ActualWidth / 72
                    Case Else
                        bdata.CellStyle = .FindResource("RightCellStyle")
                        bdata.Width = glSeasonW.ActualWidth / 34
                End Select

                ' The WAR, PV and Rnk columns show only when glData.Test is set.
                If Not glData.Test And (k = 17 Or k = 18 Or k = 19) Then bdata.Visibility = Visibility.Collapsed

                If glData.ColSort(k) = glRep.Sort Then
                    bdata.FontWeight = FontWeights.Bold
                End If

                ' Columns without a format code keep a Nothing StringFormat and show the cell text
                ' as it is.
                bdata.Binding.StringFormat = cform(k)
                .Columns.Add(bdata)
                .CellStyle = .FindResource("CellStyle")
            Next

            .DataContext = DT
            .RowStyle = glSeasonW.dg_Draft.FindResource("UnRealRow")
            .Style = .FindResource("DefaultDataGrid")
            .HorizontalScrollBarVisibility = ScrollBarVisibility.Hidden
            .FontSize = GetFontSize(11, False)
            .HeadersVisibility = DataGridHeadersVisibility.Column
            .RowHeight = glSeasonW.ActualHeight / 40
            .Visibility = Visibility.Visible

        End With

    End Sub
    ''' <summary>
    ''' Pitcher counterpart of ShowDraftPlayersB, with 30 columns and 28 three-character codes for
    ''' columns 2 to 29, rendered the same way.
    ''' </summary>
    Sub ShowDraftPlayersP()

        Dim DT As New DataTable("Stats")
        Dim dc As DataColumn
        dc = New DataColumn()
        dc.DataType = GetType(String)
        DT.Columns.Add(dc)
        dc = New DataColumn()
        dc.DataType = GetType(String)
        DT.Columns.Add(dc)

        Dim maxcols As Integer = 0
        Dim ary As String() = Split("PITCHER*AGE*THR*ST**RL**GS*GR*IP*H*HR*BB*K*ERA*WHIP*H/9*HR/9*BB/9*K/9*K/BB*WAR*PV*Rnk*W*L*S**POS", "*")

        For k As Integer = 1 To UBound(ary)
            dc = New DataColumn()

            Select Case k
                Case 0, 2 To 6, 27, 28
                    dc.DataType = GetType(String)
                Case Else
                    dc.DataType = GetType(Single)
            End Select

            DT.Columns.Add(dc)
        Next
        ary = Split("YEAR*PITCHER*AGE*THR*ST**RL**GS*GR*IP*H*HR*BB*K*ERA*WHIP*H/9*HR/9*BB/9*K/9*K/BB*WAR*PV*Rnk*W*L*S**POS", "*")
        maxcols = DT.Columns.Count
        Dim cform(maxcols) As String
        ReDim glData.ColSort(maxcols)
        glData.ColSort(0) = 222

        Dim s As String = ""
        ' Codes -1 to -5 give throws, Start, StartBonus, Relief and ReliefBonus. So Start fills ST
        ' in column 4 and its bonus fills the unlabeled column 5, and likewise for RL in columns 6
        ' and 7.
        Dim s2 As String = "555-01-02-03-04-05004026008009011012013024025034035033028027998997996001002007111999"

        For i As Integer = 1 To glSplitStatsSort.Count - 1

            Dim pitcher As c_PitchersDB = glPitchersDB(glSplitStatsSort(i))

            s = Format(pitcher.Year, "")
            Dim name = pitcher.sName + ", " + pitcher.cName
            s += ":" + name

            For g As Integer = 1 To Len(s2) / 3
                Dim tc As Double = Val(Mid(s2, 1 + (g - 1) * 3, 3))
                glData.ColSort(g + 1) = tc
                Dim sStat As String = ""

                Select Case tc
                    Case 555
                        sStat = CStr(pitcher.Age)
                    Case -1
                        sStat = "R"
                        If pitcher.Throws = 2 Then sStat = "L"
                        ' A switch pitcher shows B even when Throws is 2.
                        If pitcher.Switch Then sStat = "B"
                    Case -2
                        sStat = ""
                        If pitcher.Start > 0 Then sStat = Format(pitcher.Start, "")
                    Case -3
                        sStat = ""
                        If pitcher.StartBonus > 0 Then sStat = Format(pitcher.StartBonus, "")
                    Case -4
                        sStat = ""
                        If pitcher.Relief > 0 Then sStat = Format(pitcher.Relief, "")
                    Case -5
                        sStat = ""
                        If pitcher.ReliefBonus > 0 Then sStat = Format(pitcher.ReliefBonus, "")
                    Case 1 To 23, 26
                        sStat = Format(pitcher.Stats.Real_S(tc), "")
                        ' Real_S(8) is shown divided by three, the same figure GetRIP starts from.
                        If tc = 8 Then sStat = Format(pitcher.Stats.Real_S(tc) / 3, "")
                        cform(g + 1) = "######0"
                    Case 24, 25, 27, 28, 33, 34, 35
                        sStat = Format(pitcher.Stats.Real_S(tc), "###0.00")
                        cform(g + 1) = "###0.00"
                    Case 111
                        sStat = ""
                    Case 996 'Pool rank
                        sStat = Format(pitcher.PoolRank, "")
                        cform(g + 1) = "#####0"
                    Case 997 'PV
                        sStat = Format(pitcher.PV, "")
                        cform(g + 1) = "#####0.00"
                    Case 998 'WAR
                        sStat = Format(pitcher.WAR, "")
                        cform(g + 1) = "#####0.0"

                    ' POS comes from the linked batter record, if there is one, and lists
                    ' positions 2 to 9 with RealF_S(1, j) and the rating.
                    Case 999
                        sStat = ""
                        If pitcher.CrossBatter > 0 Then
                            With glBattersDB(pitcher.CrossBatter)
                                For j As Integer = 2 To 9
                                    If .Fielding(j).Def > 0 Then
                                        If sStat <> "" Then sStat += ", "
                                        sStat += Trim(Mid("P C 1B2B3BSSLFCFRF", 1 + (j - 1) * 2, 2))
                                        sStat += " " + Format(.Stats.RealF_S(1, j), "")
                                        sStat += " [" + Format(.Fielding(j).Def, "") + "]"
                                    End If
                                Next
                            End With
                        End If
                End Select
                s += ":" + sStat
            Next

            Dim row As DataRow = DT.NewRow()
            Dim [ParamArray]() As String = Split(s, ":")
            For j As Integer = 0 To UBound([ParamArray])
                Select Case j
                    ' Columns 1, 3 to 7 and 28 onward keep text, so blank ratings stay blank; the
                    ' rest become numbers through Val.
                    Case 1, 3 To 7, 28 To 29
                        row(j) = [ParamArray](j)
                    Case Else
                        row(j) = Val([ParamArray](j))
                End Select
            Next
            DT.Rows.Add(row)

            pitcher = Nothing

        Next

        With glSeasonW.dg_Draft

            .Columns.Clear()
            .SnapsToDevicePixels = True

            For k As Integer = 0 To maxcols - 1
                Dim bdata As New DataGridTextColumn
                bdata.Header = ary(k)

                Dim bind As New Binding(DT.Columns(k).ColumnName)
                bdata.Binding = bind
                bdata.FontSize = GetFontSize(11, False)

                Select Case k
                    Case 1, 29
                        bdata.HeaderStyle = .FindResource("ColumnHeaderLeft")
                        bdata.Width = glSeasonW.ActualWidth / 10
                    ' ST and RL get narrow right-aligned columns, and their bonus columns 5 and 7
                    ' use a 9-point font.
                    Case 4, 6
                        bdata.Width = glSeasonW.ActualWidth / 60
                        bdata.CellStyle = .FindResource("RightCellStyle")
                    Case 5, 7
                        bdata.HeaderStyle = .FindResource("ColumnHeaderLeft")
                        bdata.FontSize = GetFontSize(9, False)
                        bdata.Width = glSeasonW.ActualWidth / 60
                    Case 25, 26, 27
                        bdata.CellStyle = .FindResource("RightCellStyle")
                        bdata.Width = glSeasonW.ActualWidth / 50
                    Case 28
                        bdata.Width = glSeasonW.ActualWidth / 78
                    Case Else
                        bdata.CellStyle = .FindResource("RightCellStyle")
                        bdata.Width = glSeasonW.ActualWidth / 34
                End Select

                ' As in the batter grid, WAR, PV and Rnk show only with glData.Test set.
                If (k = 22 Or k = 23 Or k = 24) And Not glData.Test Then bdata.Visibility = Visibility.Collapsed

                If glData.ColSort(k) = glRep.Sort Then
                    bdata.FontWeight = FontWeights.Bold
                End If

                bdata.Binding.StringFormat = cform(k)
                .Columns.Add(bdata)
                .CellStyle = .FindResource("CellStyle")
            Next

            .DataContext = DT
            .RowStyle = glSeasonW.dg_Draft.FindResource("UnRealRow")
            .Style = .FindResource("DefaultDataGrid")
            .HorizontalScrollBarVisibility = ScrollBarVisibility.Hidden
            .FontSize = GetFontSize(11, False)
            .HeadersVisibility = DataGridHeadersVisibility.Column
            .RowHeight = glSeasonW.ActualHeight / 40
            .Visibility = Visibility.Visible

        End With

    End Sub

End Module
