' Builds and drives the draft set-up screens of the season window: choosing the draft season, the
' draft type, the multi-year rule, the AI target and the player pool, filling the draft-order
' slots, and starting or resuming the draft. Picking a season in the year combo loads it into
' glDraft and opens the set-up screen. That screen has three panels that are redrawn together: the
' team pick list, the order slots and the button column. Clicking a team sets mSel, and a later
' click on an order slot writes that team into glDraft.Order, after which both panels are rebuilt
' and the pick counts recounted. The pool combo's index is kept in mPoolSel and matches mPool,
' whose entry 0 stands for the season's own players; StartDraft_Click uses it to load the pool
' before the draft starts.
Option Explicit On
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Display_Draft

    ''' <summary>
    ''' Set to 1 whenever ShowDraft opens the draft screen.
    ''' </summary>
    Private mDraftShowing As Integer
    ''' <summary>
    ''' Number of order slots held by each team, indexed like glTeamsDB; rebuilt by SetPickCount,
    ''' with empty slots tallied in element 0.
    ''' </summary>
    Private mPicks() As Integer

    ''' <summary>
    ''' glTeamsDB index of the team highlighted in the pick list, or 0 when none; DraftOrder_Click
    ''' places it into a slot and then resets it.
    ''' </summary>
    Private mSel As Integer

    ''' <summary>
    ''' Pool names in the same order as the pool combo items: entry 0 is FromSeason (the season's
    ''' own players), and entries from 1 on come from the Pool folder.
    ''' </summary>
    Private mPool() As String
    ''' <summary>
    ''' Index into mPool of the chosen pool; it is kept across rebuilds of the button column so the
    ''' same pool stays selected, and it is -1 when the combo has no selection.
    ''' </summary>
    Private mPoolSel As Integer
    Private mNoPools As Integer

    ''' <summary>
    ''' Panels of the set-up screen; ShowDraftStart replaces them with new instances, and the Show
    ''' routines redraw them in place.
    ''' </summary>
    Private g_Picks As New Grid
    Private g_Order As New Grid
    Private stk_Buttons As New StackPanel

    ''' <summary>
    ''' The single-team button is offered only when the Pool folder holds at least one file matching
    ''' *b.re4, and the loop stops at the first match because only existence matters. The panel is
    ''' made visible even when it is empty.
    ''' </summary>
    Public Sub SetSTButton()

        glSeasonW.stkDraftRoster.Children.Clear()

        glSeasonW.stkDraftRoster.Orientation = Orientation.Horizontal

        ' Set the Pool directory selection option.
        Dim di As New IO.DirectoryInfo(glUserPath & "Pool")
        Dim diar1 As IO.FileInfo() = di.GetFiles("*b.re4")

        Dim dra As IO.FileInfo
        Dim Found As Boolean = False
        For Each dra In diar1
            Found = True
            Exit For
        Next

        If Found Then
            glSeasonW.stkDraftRoster.Children.Add(Display_Buttons.AddButton("SINGLE TEAM", "", 80, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 10, 1, False, False, False))
        End If

        glSeasonW.stkDraftRoster.Visibility = Visibility.Visible

    End Sub
    ''' <summary>
    ''' Resets the screen to its no-season state: glYear is cleared before DisplayDraftHeader so the
    ''' header reads Draft Screen, and mPoolSel goes back to 0, the season's own players.
    ''' </summary>
    Public Sub ShowDraft()

        glYear = ""
        mPoolSel = 0

        DisplayDraftHeader()

        mDraftShowing = 1

        SetBlankBackground()

        glSeasonW.cmbDraftYear.Visibility = Visibility.Visible
        glSeasonW.stkDraftRoster.Visibility = Visibility.Hidden

        glSeasonW.dg_Draft.Visibility = Visibility.Collapsed

        AddDraftCombo()

        ' Runs after the roster panel is hidden above, and it makes the panel visible again, so
        ' the single-team button shows whenever a pool exists.
        SetSTButton()

        ' Hide all menu options.
        For Item As Integer = 1 To 1
            ' FindName is resolved late-bound, and with the range 1 To 1 only dp_menumain1 is
            ' looked up.
            glSeasonW.FindName("dp_menumain" & Format(Item, "")).visibility = Visibility.Collapsed
        Next

        ' Hide work screens.
        glSeasonW.dp_Create_Exhibition.Visibility = Visibility.Hidden

        glSeasonW.g_Draft_Setup.Children.Clear()

        glSeasonW.dp_mnumain.Visibility = Visibility.Visible
        glSeasonW.dp_Draft.Visibility = Visibility.Visible

        ShowDraftIntro()

    End Sub
    ''' <summary>
    ''' Fills the set-up area with fixed help text on the three draft scenarios and hides the left,
    ''' top and grid areas that the running draft uses.
    ''' </summary>
    Public Sub ShowDraftIntro()

        glSeasonW.g_Draft_Setup.Children.Clear()
        SetGrid(glSeasonW.g_Draft_Setup, 1, 1, 0, "1")

        Dim st1 As New StackPanel
        st1.Margin = New Thickness(8)
        glSeasonW.g_Draft_Setup.Children.Add(st1)

        Dim g As Grid = AddGridStructureOption("Draft Introduction", st1, glSeasonW, 0, False, False)

        AddGridRow(g, 0)
        AddGridTB(g, "This is the main draft screen where you will actually perform your draft.  There are three broad draft scenarios.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        g = AddGridStructureOption("Draft From Existing Season", st1, glSeasonW, 0, False, False)

        AddGridRow(g, 0)
        AddGridTB(g, "In this scenario you have already created a season containing all the players you wish to draft.  Select the season from the drop-down list above and then ensure you have the default 'Use Existing Players' pool option selected.  You will then be ready to start your draft.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        g = AddGridStructureOption("Draft From Player Pool", st1, glSeasonW, 0, False, False)

        AddGridRow(g, 0)
        AddGridTB(g, "In this scenario you need to have created your draft season. The actual players included in that season are irrelevant.  You must also have created a player pool to draft from using the Pool tab.  Select the season from the drop-down list above and then select the player pool from the pool list.  You will then be ready to start your draft.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        g = AddGridStructureOption("Draft a Single Team", st1, glSeasonW, 0, False, False)

        AddGridRow(g, 0)
        AddGridTB(g, "In this scenario you will create a single team from a player pool.  Click the Single Team Draft button above (only available if at least one player pool is available).  You will need to provide basic information for the team. Then select the player pool from the pool list.  You will then be ready to start your draft.  In this scenario you CANNOT save during the draft.  The team must be drafted from start to finish.  At the conclusion of the draft the team will be saved and will be available when you create a future season.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        glSeasonW.g_Draft_Setup.VerticalAlignment = VerticalAlignment.Top
        glSeasonW.g_Draft_Setup.Visibility = Visibility.Visible
        glSeasonW.g_Draft_Left.Visibility = Visibility.Hidden
        glSeasonW.g_Draft_Top.Visibility = Visibility.Hidden

        glSeasonW.dg_Draft.Visibility = Visibility.Hidden

    End Sub
    ''' <summary>
    ''' Rebuilds the season combo from glSeasons. Each item's Tag holds its index as text, which
    ''' DraftYear_Changed turns back into the season name.
    ''' </summary>
    Public Sub AddDraftCombo()

        With glSeasonW
            Dim cbi As ComboBoxItem
            Dim season As Integer = 0

            ' The handler is taken off while the list is rebuilt, so clearing it loads no season.
            RemoveHandler .cmbDraftYear.SelectionChanged, AddressOf DraftYear_Changed
            .cmbDraftYear.Items.Clear

            .FontSize = GetFontSize(12, False)

            .cmbDraftYear.Text = "Select Year"
            .Foreground = Brushes.Black

            For Item As Integer = 0 To glSeasons.Count - 1
                cbi = New ComboBoxItem
                cbi.Content = Trim(glSeasons(Item))
                cbi.Tag = Format(Item, "")

                .FontSize = GetFontSize(12, False)
                .cmbDraftYear.Items.Add(cbi)

            Next Item
            .cmbDraftYear.Margin = New Thickness(GetFontSize(5, False), 0, GetFontSize(5, False), 0)
            .cmbDraftYear.IsEnabled = True
            ' With no season selected, the first real pick raises SelectionChanged, even if it is
            ' the first item.
            .cmbDraftYear.SelectedIndex = -1
            AddHandler .cmbDraftYear.SelectionChanged, AddressOf DraftYear_Changed
        End With

    End Sub
    ''' <summary>
    ''' The chosen season is loaded as a draft season. A draft saved in its Draft.re4 carries on;
    ''' otherwise a new draft is set up with one entry per team (index 0 a placeholder) and no
    ''' order yet, and the set-up screen is shown.
    ''' </summary>
    Private Sub DraftYear_Changed(sender As Object, e As SelectionChangedEventArgs)

        e.Handled = True
        ' Val reads the Tag written by AddDraftCombo; for example, Tag "2" gives glSeasons(2).
        glYear = glSeasons(Val(CType(glSeasonW.cmbDraftYear.SelectedItem, ComboBoxItem).Tag))

        ' LoadSaveSeason leaves glDraft as it was when the season holds no Draft.re4.
        glDraft = New c_Draft
        LoadSaveSeason(True, True)

        DisplayDraftHeader()

        If glDraft.Started Then
            ShowMainDraft()
        Else
            ' 162 games as SingleTeamDraft sets; the AI Usage Target box changes it.
            glDraft.AI_Games = 162
            ' Teams gets one c_DraftAI per glTeamsDB entry, so it can be indexed by the same team
            ' numbers.
            For Team As Integer = 0 To glTeamsDB.Count - 1
                glDraft.Teams.Add(New c_DraftAI)
            Next Team
            SetDraftStart()
            ShowDraftStart()
        End If

    End Sub
    Public Sub DisplayDraftHeader()

        With glSeasonW

            SetHeader(.bdrDraft, .imgDraftLogo)

            .lblDraftName.FontSize = GetFontSize(20, False)

            If glYear <> "" Then
                .lblDraftName.Content = glYear & " Draft"
            Else
                .lblDraftName.Content = "Draft Screen"
            End If


        End With

    End Sub
    ''' <summary>
    ''' Counts how many order slots each team holds. Slots run from 1 to glTeamsDB.Count - 1 and an
    ''' empty slot holds 0, so blanks are tallied in mPicks(0), which the pick list never shows.
    ''' Example: with Order(1..4) = 3, 0, 3, 1 the result is mPicks(3) = 2, mPicks(1) = 1 and
    ''' mPicks(0) = 1.
    ''' </summary>
    Public Sub SetPickCount()

        ReDim mPicks(glTeamsDB.Count - 1)

        For Team As Integer = 1 To glTeamsDB.Count - 1
            mPicks(glDraft.Order(Team)) += 1
        Next Team

    End Sub
    ''' <summary>
    ''' Builds the four-column set-up screen: options in column 0, the team pick list in 1, the
    ''' order slots in 2 and the buttons in 3. mSel is cleared so no team starts highlighted.
    ''' </summary>
    Public Sub ShowDraftStart()

        mSel = 0

        glSeasonW.g_Draft_Setup.Children.Clear()
        SetGrid(glSeasonW.g_Draft_Setup, 2, 4, 0, "1111")

        Dim sv As New ScrollViewer
        sv.Height = glSeasonW.ActualHeight * 0.9

        Dim g_Draft_Outer As New Grid
        SetGrid(g_Draft_Outer, 1, 1, 0, "1")
        Grid.SetColumnSpan(g_Draft_Outer, 2)

        glSeasonW.g_Draft_Setup.Children.Add(sv)
        sv.Content = g_Draft_Outer

        Dim st1 As New StackPanel
        st1.Margin = New Thickness(8)
        g_Draft_Outer.Children.Add(st1)

        Dim g As Grid

        ' A single-team draft has no order between teams, so the draft type choice is left out.
        If glDraft.SingleTeam = False Then

            g = AddGridStructureOption("Draft Options", st1, glSeasonW, 0, False, False)

            For Item As Integer = 0 To 2

                AddGridRow(g, 0)

                Dim txt As String = ""
                Select Case Item
                    Case 0
                        txt = "Straight Draft"
                    Case 1
                        txt = "Serpentine Draft"
                    Case 2
                        txt = "Random Serpentine"
                End Select

                Dim rradi As RadioButton = GetOptionsRadioButton(txt)

                ' The Tag index becomes glDraft.Type in Draft_Type_Checked: 0 straight, 1
                ' serpentine, 2 random serpentine.
                rradi.Tag = Format(Item, "")
                rradi.GroupName = "DraftType"
                ' IsChecked is set before the Checked handler is attached, so restoring the saved
                ' type does not run Draft_Type_Checked.
                rradi.IsChecked = glDraft.Type = Item

                AddHandler rradi.Checked, AddressOf Draft_Type_Checked
                Grid.SetRow(rradi, g.RowDefinitions.Count - 1)
                g.Children.Add(rradi)

                AddGridRow(g, 0)

                Select Case Item
                    Case 0
                        AddGridTB(g, "Teams will draft in all rounds using the initial draft order.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
                    Case 1
                        AddGridTB(g, "For odd-numbered rounds, teams will draft in initial draft order.  For even-numbered rounds, the order is reversed.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
                    Case 2
                        AddGridTB(g, "Same as Serpentine Draft except that the draft order is randomly reset at the start of rounds 3, 5, 7 etc.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
                End Select
            Next Item

        End If

        g = AddGridStructureOption("Multi-Year Players", st1, glSeasonW, 0, False, False)

        For Item As Integer = 0 To 1

            AddGridRow(g, 0)

            Dim txt As String = ""
            Select Case Item
                Case 0
                    txt = "Allow Multiple Picks"
                Case 1
                    txt = "Pick Only Once"
            End Select

            Dim rradi As RadioButton = GetOptionsRadioButton(txt)
            ' Tag 0 (allow multiple picks) or 1 (pick only once) becomes glDraft.SinglePlayer in
            ' Draft_Multi_Checked.
            rradi.Tag = Format(Item, "")
            rradi.GroupName = "MultiType"
            rradi.IsChecked = glDraft.SinglePlayer = Item

            AddHandler rradi.Checked, AddressOf Draft_Multi_Checked
            Grid.SetRow(rradi, g.RowDefinitions.Count - 1)
            g.Children.Add(rradi)

            AddGridRow(g, 0)

            Select Case Item
                Case 0
                    AddGridTB(g, "A player can be selected more than once if he appears in multiple years.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
                Case 1
                    AddGridTB(g, "A player can only be selected once. All other records for him will then be removed.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
            End Select
        Next Item

        g = AddGridStructureOption("AI Usage Target", st1, glSeasonW, 0, False, False)

        Dim st As New StackPanel
        st.Orientation = Orientation.Horizontal
        AddGridRow(g, 0)
        Grid.SetRow(st, 1)
        g.Children.Add(st)

        AddStkTB(st, "Target Games", 0, "$--", "")
        st.Children.Add(GetOptionsTextBox(st, "AI_Games", 4, 50, False, 0, ""))

        AddGridRow(g, 0)
        AddGridTB(g, "Recommended that this is never set below 154 games, irrespective of the length of your season.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        g_Picks = New Grid
        Grid.SetColumn(g_Picks, 1)
        glSeasonW.g_Draft_Setup.Children.Add(g_Picks)
        ShowPickGrid()

        g_Order = New Grid
        Grid.SetColumn(g_Order, 2)
        glSeasonW.g_Draft_Setup.Children.Add(g_Order)
        ' ShowOrderGrid ends by calling ShowDraftButtons, which at this point fills the previous
        ' stk_Buttons; the new panel created below is filled by the ShowDraftButtons call that
        ' follows it.
        ShowOrderGrid()

        stk_Buttons = New StackPanel
        stk_Buttons.Orientation = Orientation.Vertical
        stk_Buttons.Margin = New Thickness(0, GetThickness(10), 0, 0)
        stk_Buttons.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetRow(stk_Buttons, 0)
        Grid.SetColumn(stk_Buttons, 3)
        glSeasonW.g_Draft_Setup.Children.Add(stk_Buttons)
        ShowDraftButtons()

        glSeasonW.g_Draft_Setup.Visibility = Visibility.Visible
        glSeasonW.g_Draft_Left.Visibility = Visibility.Hidden
        glSeasonW.g_Draft_Top.Visibility = Visibility.Hidden

        glSeasonW.dg_Draft.Visibility = Visibility.Hidden

    End Sub
    ''' <summary>
    ''' Rebuilds the button column from glDraft's current state. It runs after every order change
    ''' through ShowOrderGrid, so the start or resume text follows the slots.
    ''' </summary>
    Public Sub ShowDraftButtons()

        stk_Buttons.Children.Clear()

        ' DraftOK stays True only when every slot from 1 to Count - 1 has a team; a single 0
        ' blocks starting or resuming.
        Dim DraftOK As Boolean = True
        For Team As Integer = 1 To glTeamsDB.Count - 1
            If glDraft.Order(Team) = 0 Then
                DraftOK = False
            End If
        Next Team

        Dim g As New Grid

        ' The pool can only be chosen before the draft starts; after that the whole section is
        ' left out.
        If glDraft.Started = False Then

            g = AddGridStructureOption("Player Pool", stk_Buttons, glSeasonW, 0, False, False)

            mNoPools = 0
            Dim di As New IO.DirectoryInfo(glUserPath & "Pool")
            Dim diar1 As IO.FileInfo() = di.GetFiles("*b.re4")
            ' mPool and mNoPools are rebuilt from the folder on each call, so pools added or
            ' removed on disk show up at the next redraw.
            ReDim mPool(0)
            mPool(0) = "FromSeason"

            Dim dra As IO.FileInfo
            Dim PoolName As String
            For Each dra In diar1
                ' Drops the last six characters of the file name; for example, Classics_B.re4 (14
                ' characters) gives Classics, the prefix StartDraft_Click later extends with
                ' _B.re4 and _P.re4.
                PoolName = Left(dra.Name, Len(dra.Name) - 6)
                mNoPools += 1
                ReDim Preserve mPool(UBound(mPool) + 1)
                mPool(UBound(mPool)) = PoolName
            Next

            Dim cmbPool As New ComboBox
            AddGridRow(g, 0)
            Grid.SetRow(cmbPool, g.RowDefinitions.Count - 1)
            g.Children.Add(cmbPool)

            With cmbPool
                Dim cbi As ComboBoxItem

                .Items.Clear()

                .FontSize = GetFontSize(10, False)
                .Text = "Use Existing Players"

                cbi = New ComboBoxItem
                .Foreground = Brushes.Black
                cbi.Content = "Use Existing Players"
                cbi.Tag = Format(0, "")

                .FontSize = GetFontSize(10, False)
                .Items.Add(cbi)
                cmbPool.SelectedIndex = 0

                ' A single-team draft must come from a pool, so the Use Existing Players item is
                ' hidden and pool 1 is the default choice.
                If glDraft.SingleTeam = True Then
                    cbi.Visibility = Visibility.Hidden
                    cmbPool.SelectedIndex = 1
                    mPoolSel = 1
                End If

                For Item As Integer = 1 To UBound(mPool)
                    cbi = New ComboBoxItem

                    cbi.Content = Trim(mPool(Item))
                    cbi.Tag = Format(Item, "")

                    .FontSize = GetFontSize(10, False)
                    .Items.Add(cbi)

                    ' An item is selected when it matches the pool saved in glDraft or the pool
                    ' chosen before this rebuild. With Or both tests run, and mPoolSel moves to
                    ' the matched index so the combo index and the mPool index stay equal.
                    If Trim(mPool(Item)) = glDraft.PoolName Or Trim(mPool(Item)) = mPool(mPoolSel) Then
                        cmbPool.SelectedIndex = Item
                        mPoolSel = Item
                    End If

                Next

                .Margin = New Thickness(GetFontSize(5, False), 0, GetFontSize(5, False), 0)
                .IsEnabled = True
                ' The handler is attached after the initial selection, so only user changes reach
                ' Pool_Changed.
                AddHandler cmbPool.SelectionChanged, AddressOf Pool_Changed
            End With

        End If

        If glDraft.SingleTeam = False Then

            g = AddGridStructureOption("Draft Order", stk_Buttons, glSeasonW, 0, False, False)

            AddGridRow(g, 0)
            g.Children.Add(AddButton("Random Order", "", 63, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, 0, 1, True, False, False))

            AddGridRow(g, 0)
            AddGridTB(g, "This will clear the current order and randomly place all teams in order with one pick each.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        End If

        g = AddGridStructureOption("Start Draft", stk_Buttons, glSeasonW, 0, False, False)

        AddGridRow(g, 0)

        If glDraft.Started = False Then
            If DraftOK = True Then
                AddGridTB(g, "This will put all players into the draft pool and move to the 1st pick of the 1st round.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

                AddGridRow(g, 0)
                g.Children.Add(AddConfirmButton("Start Draft", 7, g.RowDefinitions.Count - 1, 0, True, False))
            Else
                AddGridTB(g, "You need to fill all draft order slots before you can start the actual draft.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
            End If
        Else
            If DraftOK = True Then
                ' This button goes straight into stk_Buttons rather than into the section grid.
                stk_Buttons.Children.Add(AddConfirmButton("Resume Draft", 7, 0, 0, True, False))
                AddGridTB(g, "This will resume the draft with the new order.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
            Else
                AddGridTB(g, "You need to fill all draft order slots before you can resume draft.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")
            End If
        End If

        If glDraft.SingleTeam = False Then

            g = AddGridStructureOption("Team Selection Instructions", stk_Buttons, glSeasonW, 0, False, False)

            AddGridRow(g, 0)
            AddGridTB(g, " - To allocate a draft position to a team, click their name on the team list and then click the draft position.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

            AddGridRow(g, 0)
            AddGridTB(g, " - To remove a team from the draft order, click the name in the desired position.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

            AddGridRow(g, 0)
            AddGridTB(g, " - The team display will indicate how many draft picks each team has been allocated in the round.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

            AddGridRow(g, 0)
            AddGridTB(g, " - At the completion of each round, you have the opportunity to return to this screen to amend the draft order.", Brushes.Black, g.RowDefinitions.Count - 1, 0, "I.", 11, 1, 1, "", "")

        End If

    End Sub
    ''' <summary>
    ''' The combo index equals the mPool index because item 0 is Use Existing Players; SelectedIndex
    ''' is read late-bound from sender.
    ''' </summary>
    Private Sub Pool_Changed(sender As Object, e As SelectionChangedEventArgs)

        mPoolSel = sender.selectedindex

    End Sub
    ''' <summary>
    ''' One row per draft slot plus a heading row. Each name cell's Border carries its slot number
    ''' in Tag for DraftOrder_Click, and empty slots show a blank name.
    ''' </summary>
    Public Sub ShowOrderGrid()

        SetGrid(g_Order, glTeamsDB.Count + 1, 2, 0, "19")
        g_Order.Children.Clear()

        Grid.SetColumn(g_Order, 2)

        If glDraft.SingleTeam = False Then

            AddGridTB(g_Order, "Draft Order", Brushes.Black, 0, 1, "L", 14, 1, 2, "", "")

            Dim s As String = ""
            For Team As Integer = 1 To glTeamsDB.Count - 1

                s = ""
                If glDraft.Order(Team) > 0 Then s = glTeamsDB(glDraft.Order(Team)).Name

                AddGridTB(g_Order, Format(Team, "") & "  ", Brushes.Black, Team, 0, "RI", 12, 1, 1, "", "")
                AddGridTB(g_Order, "   " & s, Brushes.Black, Team, 1, "L=", 12, 1, 1, "", "")

                ' The name cell is the last child added, so this is the Border for the current
                ' slot.
                Dim B1 As Border = g_Order.Children(g_Order.Children.Count - 1)
                AddHandler B1.MouseDown, AddressOf DraftOrder_Click
                B1.Tag = Team
            Next Team

        End If

        ' Rebuilding the buttons keeps the start or resume message in line with the slots just
        ' drawn.
        ShowDraftButtons()

    End Sub
    ''' <summary>
    ''' Clicking an empty slot puts the highlighted team there; with no team highlighted mSel is 0
    ''' and the slot stays empty. Clicking a filled slot empties it. Either way the highlight is
    ''' dropped and both panels are redrawn so the pick counts update.
    ''' </summary>
    Public Sub DraftOrder_Click(sender As Object, e As MouseButtonEventArgs)

        Dim Tm As Integer = Val(sender.tag)

        If glDraft.Order(Tm) = 0 Then

            glDraft.Order(Tm) = mSel
        Else
            glDraft.Order(Tm) = 0
        End If

        mSel = 0

        ShowPickGrid()
        ShowOrderGrid()
    End Sub
    Public Sub DraftPick_Click(sender As Object, e As MouseButtonEventArgs)

        ' The Tag holds the team's glTeamsDB index, not its row, so sorting the list does not
        ' change which team is chosen; clicking the highlighted team again clears the highlight.
        Dim Tm As Integer = Val(sender.tag)

        If mSel = Tm Then
            mSel = 0
        Else
            mSel = Tm
        End If

        ShowPickGrid()
        ShowOrderGrid()
    End Sub
    ''' <summary>
    ''' Lists teams in glTeamSort order next to the number of slots each holds, with "-" for none.
    ''' SetPickCount runs first so the counts reflect the current Order.
    ''' </summary>
    Public Sub ShowPickGrid()

        Dim s As String

        SetPickCount()
        g_Picks.Children.Clear()
        Grid.SetColumn(g_Picks, 1)

        If glDraft.SingleTeam = False Then

            SetGrid(g_Picks, glTeamsDB.Count, 2, 0, "15")

            s = ""
            AddGridTB(g_Picks, "Team Picks", Brushes.Black, 0, 1, "L", 14, 1, 2, "", "")

            For team As Integer = 1 To glTeamsDB.Count - 1

                Dim T As Integer = glTeamSort(team)

                s = "-"
                If mPicks(T) > 0 Then s = Format(mPicks(T), "")

                Dim fnt As Integer = 12
                Dim c As Brush = Brushes.Black
                Dim Supp As String = ""

                If T = mSel Then
                    Supp = "B"
                End If

                ' While a team is highlighted, every other team name is drawn gray.
                If mSel > 0 And T <> mSel Then
                    c = Brushes.Gray
                End If

                AddGridTB(g_Picks, s, Brushes.Gray, team, 0, "CI" + Supp, 12, 1, 1, "", "")
                AddGridTB(g_Picks, glTeamsDB(T).Name, c, team, 1, "L" + Supp, fnt, 1, 1, "", "")

                ' The last child added is the team-name block, which takes the click; the count
                ' cell does not.
                Dim B1 As TextBlock = g_Picks.Children(g_Picks.Children.Count - 1)
                AddHandler B1.MouseDown, AddressOf DraftPick_Click
                B1.Tag = Format(T, "")
            Next team

        End If

    End Sub
    Public Sub Draft_Type_Checked(sender As Object, e As RoutedEventArgs)

        ' The Tag 0, 1 or 2 set in ShowDraftStart is read from the event source and becomes
        ' glDraft.Type.
        Dim o As Object = e.Source.Tag
        glDraft.Type = Val(o)

    End Sub
    Public Sub Draft_Multi_Checked(sender As Object, e As RoutedEventArgs)

        Dim o As Object = e.Source.Tag
        glDraft.SinglePlayer = Val(o)

    End Sub
    ''' <summary>
    ''' For a draft not yet started, loads the chosen pool's batter and pitcher files, reloads the
    ''' season and calls StartDraft; a draft that has started goes straight to ShowMainDraft.
    ''' </summary>
    Public Sub StartDraft_Click()

        Mouse.OverrideCursor = Cursors.Wait

        If glDraft.Started = False Then

            ' With mPoolSel at -1 no pool is loaded, but StartDraft still runs.
            If mPoolSel > -1 Then

                ' Pool 0 is the season's own players: CreatePoolFromYear is called first, and the
                ' FromSeason files are deleted after the season is reloaded.
                If mPoolSel = 0 Then
                    CreatePoolFromYear()
                End If
                ' ShowDraftButtons compares pool names against PoolName when it picks the selected
                ' item.
                glDraft.PoolName = Trim(mPool(mPoolSel))
                Dim FName As String = glUserPath & "Pool\" & Trim(mPool(mPoolSel))
                LSBinary(glBattersDB, FName & "_B.re4", True)
                LSBinary(glPitchersDB, FName & "_P.re4", True)
                ' The wait cursor is cleared for the LoadSaveSeason call and set again afterwards.
                Mouse.OverrideCursor = Nothing

                LoadSaveSeason(False, False)

                If mPoolSel = 0 Then
                    KillFile(glUserPath & "Pool\FromSeason_B.re4")
                    KillFile(glUserPath & "Pool\FromSeason_P.re4")
                End If
                Mouse.OverrideCursor = Cursors.Wait
            End If

            StartDraft()

        End If

        ShowMainDraft()
        Mouse.OverrideCursor = Nothing

    End Sub
    ''' <summary>
    ''' Starts from the order pa(t) = t and makes Count - 1 random swaps, so pa stays a
    ''' rearrangement of the team numbers as long as fRand returns values from 1 to Count - 1.
    ''' Example with four teams: pa = 1, 2, 3, 4; swapping positions 2 and 4 gives 1, 4, 3, 2, so
    ''' Order(2) = 4 and Order(4) = 2.
    ''' </summary>
    Public Sub RandomDraft_Click(sender As Object, e As RoutedEventArgs)

        e.Handled = True

        ' Declared without a type, so the elements are Object; element 0 is never filled.
        Dim pa(glTeamsDB.Count - 1)

        For team = 1 To glTeamsDB.Count - 1
            pa(team) = team
        Next

        Dim z1 As Integer
        Dim z2 As Integer
        Dim z3 As Integer
        Dim z As Integer
        For z = 1 To glTeamsDB.Count - 1
            z1 = fRand(glTeamsDB.Count - 1)
            z2 = fRand(glTeamsDB.Count - 1)
            z3 = 0
            z3 = pa(z1)
            pa(z1) = pa(z2)
            pa(z2) = z3
        Next

        For t = 1 To glTeamsDB.Count - 1
            glDraft.Order(t) = pa(t)
            ' ShowPickGrid recounts mPicks through SetPickCount right after this loop.
            mPicks(t) = 1
        Next

        ShowPickGrid()
        ShowOrderGrid()

    End Sub

    ''' <summary>
    ''' Only hides the set-up area; glDraft is left as it is.
    ''' </summary>
    Public Sub CancelDraft_Click()

        glSeasonW.g_Draft_Setup.Visibility = Visibility.Hidden

    End Sub

End Module
