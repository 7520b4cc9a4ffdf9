' Runs the draft from setup to finish for a season. SetDraftStart and StartDraft prepare the pick
' order and free every player. The Auto handlers hand every team to AIDraftPick and then restore
' each team's own AI flag, and Draft_Save stores an unfinished draft. Draft_Over opens a modal
' dialog whose choices, kept in mRemoveAll and mUsage, are read later by CompleteDraft.
' CompleteDraft prunes undrafted players, renumbers ids, resets team records, rebuilds or exports
' the season, and calls SetDraftUsage to share each team's games among its players. Team-indexed
' lists are 1-based with a placeholder at index 0.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Draft_Engine
    ''' <summary>
    ''' Shared message window. Draft_Over creates it as the options dialog. CompleteDraft closes
    ''' that instance first and then replaces it with a progress window. Draft_AutoFinish reuses it
    ''' for its own progress window.
    ''' </summary>
    Dim msg As w_message
    ''' <summary>
    ''' Tracks the Remove Non-Drafted Players box. Draft_Over resets it to False because the new
    ''' checkbox starts unchecked, and RNDP_Click flips it on every check or uncheck so the two stay
    ''' in step.
    ''' </summary>
    Dim mRemoveAll As Boolean
    Dim UsageType As Integer
    ''' <summary>
    ''' Usage mode 0 to 3, matching the radio button tags in Draft_Over. Unlike mRemoveAll it is not
    ''' reset when the dialog reopens, so the last choice is preselected. Values below 3 make
    ''' CompleteDraft call SetDraftUsage, while 3 copies real stats straight into the profiles.
    ''' </summary>
    Dim mUsage As Integer = 0

    '*******************
    ' These are the 2 key places a Draft has a change to start. 
    ' The call from Season_Reset is after you get the yearly prompt but before any options setup is started. At that time you haven't created any options that might have been set up as part of the draft.
    ' Will start a draft but wait until you open the interface on the first button dislay. 
    ' The second is the bottom of Setup_Reload_Era for an Era reload. Any randomized files are created at that time and will not care about the draft. This wat you keep uyour players with the same IDs.
    '********************
    Sub SetDraftStart()
        ' Round and Pick go back to 1 on every call, but the pick order itself comes from
        ' StoreOrder, so a saved order survives.
        With glDraft
            'reset AI settings
            .Round = 1
            .Pick = 1

            ' An empty StoreOrder gets the index 0 placeholder plus one zero per team, so the copy
            ' below can index every team. A non-empty StoreOrder is left as it is.
            If .StoreOrder.Count = 0 Then
                .StoreOrder.Clear()
                .StoreOrder.Add(0)
                For Team = 1 To glTeamsDB.Count - 1
                    .StoreOrder.Add(0)
                Next
            End If

            ' Order is rebuilt from scratch as a copy of StoreOrder, keeping the same 1-based
            ' layout with a dummy entry at 0.
            .Order.Clear()
            .Order.Add(0)

            For Team = 1 To glTeamsDB.Count - 1
                .Order.Add(.StoreOrder(Team))
            Next

            ' With a single team, team 1 is given order 1 in both lists, whatever was stored.
            If glDraft.SingleTeam = True Then
                .Order(1) = 1
                .StoreOrder(1) = 1
            End If

        End With
    End Sub

    ''' <summary>
    ''' Builds and shows the modal options dialog for finishing the draft. ShowDialog blocks until
    ''' the dialog closes, and the choices stay in mRemoveAll and mUsage for CompleteDraft to read.
    ''' </summary>
    Public Sub Draft_Over(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        mRemoveAll = False

        msg = New w_message
        With msg
            .Owner = glSeasonW
            .WindowStartupLocation = WindowStartupLocation.CenterOwner
            .SizeToContent = SizeToContent.Height
            .Width = glSeasonW.ActualWidth / 6
            Dim grd As New Grid
            .bdr_message.Child = grd
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(GetThickness(8))
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            ' Eight rows: title, checkbox, usage heading, four radio buttons in rows 3 to 6, and
            ' the button in row 7.
            SetGrid(grd, 8, 1, CSng(glSeasonW.ActualHeight / 30), "1")
            grd.Margin = New Thickness(4)
            grd.Background = Brushes.Transparent

            AddGridTB(grd, "Complete Draft", Brushes.Black, 0, 0, "CB", 12, 1, 1, "", "")
            Dim cb As New CheckBox
            Grid.SetRow(cb, 1)
            cb.Foreground = Brushes.Black
            cb.VerticalAlignment = VerticalAlignment.Bottom
            cb.Margin = New Thickness(6)
            Dim tb As New TextBlock
            tb.TextWrapping = TextWrapping.Wrap
            tb.FontSize = GetFontSize(11, False)
            tb.TextWrapping = TextWrapping.Wrap
            tb.VerticalAlignment = VerticalAlignment.Center
            tb.TextAlignment = TextAlignment.Left
            tb.Text = "Remove Non-Drafted Players"
            tb.TextAlignment = TextAlignment.Center
            cb.Content = tb
            ' The same handler serves both events because it only toggles mRemoveAll.
            AddHandler cb.Checked, AddressOf RNDP_Click
            AddHandler cb.Unchecked, AddressOf RNDP_Click
            grd.Children.Add(cb)

            AddGridTB(grd, "Player Usage", Brushes.Black, 2, 0, "CB", 12, 1, 1, "", "")
            ' Each radio button's Tag holds its index as text, for example "2" for Best Players
            ' First, which Draft_Usage_Checked turns back into mUsage.
            For usageCount As Integer = 0 To 3
                Dim ctext As String = ""
                Select Case usageCount
                    Case 0
                        ctext = "Scaled to Real-Life Starts"
                    Case 1
                        ctext = "Top Usage First"
                    Case 2
                        ctext = "Best Players First"
                    Case 3
                        ctext = "I'll Do It Myself"
                End Select
                Dim rb As RadioButton
                rb = GetOptionsRadioButton(ctext)
                tb = rb.Content
                tb.FontSize = GetFontSize(12, False)
                rb.Tag = Format(usageCount)
                ' A shared GroupName keeps only one of the four selected at a time.
                rb.GroupName = "DraftUsage"
                rb.IsChecked = (mUsage = usageCount)
                AddHandler rb.Checked, AddressOf Draft_Usage_Checked
                Grid.SetRow(rb, 3 + usageCount)
                grd.Children.Add(rb)
            Next
            grd.Children.Add(AddButton("Complete Draft", "", 666, 7, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 10), 1, False, False, False))
        End With
        msg.ShowDialog()
    End Sub
    ''' <summary>
    ''' Reads the Tag of the checked button, which is "0" to "3", and stores it through Val as the
    ''' usage mode.
    ''' </summary>
    Sub Draft_Usage_Checked(sender As Object, e As RoutedEventArgs)
        Dim mUsagea = CType(e.Source, FrameworkElement).Tag
        mUsage = Val(mUsagea)
    End Sub
    ''' <summary>
    ''' Flips the flag rather than reading the checkbox, so it relies on mRemoveAll starting False
    ''' alongside an unchecked box.
    ''' </summary>
    Sub RNDP_Click()
        mRemoveAll = Not mRemoveAll
    End Sub

    ''' <summary>
    ''' Finalises the draft. It prunes players, syncs stat copies and resets team records. It then
    ''' either rebuilds and saves the season or exports a single team, and finally tears down the
    ''' draft screen. It closes msg first, so the Draft_Over dialog must still be assigned to msg.
    ''' </summary>
    Sub CompleteDraft()
        msg.Close()
        msg = New w_message
        Dim batter, pitcher As Integer
        With msg
            .Owner = glSeasonW
            .WindowStartupLocation = WindowStartupLocation.CenterOwner
            .SizeToContent = SizeToContent.Height
            .Width = glSeasonW.ActualWidth / 6
            Dim grd As New Grid
            .bdr_message.Child = grd
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(GetThickness(8))
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            SetGrid(grd, 3, 1, CSng(glSeasonW.ActualHeight / 30), "1")
            grd.Margin = New Thickness(4)
            grd.Background = Brushes.Transparent

            AddGridTB(grd, "Removing Players", Brushes.Black, 1, 0, "CB", 12, 1, 1, "", "")
            ' The grid's first child is the text block just added. Keeping it in glData.InputTB
            ' lets the status lines below change its text.
            glData.InputTB = CType(grd.Children(0), TextBlock)
        End With
        ' Show rather than ShowDialog, so the work below runs while the window stays open.
        msg.Show()
        msg.Refresh
        ' Index 0 is a placeholder and is never tested. When a player is removed the index steps
        ' back, so the player that slid into that slot is checked next. Team -1 players are always
        ' dropped, and Team 0 players only when mRemoveAll is set. Example: with Count 5, removing
        ' slot 2 sets batter back to 1. The next pass tests the former slot 3 at index 2, and the
        ' loop stops once batter reaches the new Count - 1 of 3.
        batter = 0
        Do
            batter = batter + 1
            If glBattersDB(batter).Team = -1 Or (glBattersDB(batter).Team = 0 And mRemoveAll = True) Then
                glBattersDB.RemoveAt(batter)
                batter = batter - 1
            End If
        Loop Until batter = glBattersDB.Count - 1
        ' Pitchers are pruned the same way as batters.
        pitcher = 0
        Do
            pitcher = pitcher + 1
            If glPitchersDB(pitcher).Team = -1 Or (glPitchersDB(pitcher).Team = 0 And mRemoveAll = True) Then
                glPitchersDB.RemoveAt(pitcher)
                pitcher = pitcher - 1
            End If
        Loop Until pitcher = glPitchersDB.Count - 1
        ' Ids are renumbered to match list positions, which shifted during pruning. Real_T(38) = 1
        ' decides the copy direction: if set, entries 1 to 36 of Real_T overwrite Real_S;
        ' otherwise Real_S overwrites Real_T. Either way the two arrays agree afterwards.
        For batter = 1 To glBattersDB.Count - 1
            glBattersDB(batter).id = batter
            If glBattersDB(batter).Stats.Real_T(38) = 1 Then
                For b = 1 To 36
                    glBattersDB(batter).Stats.Real_S(b) = glBattersDB(batter).Stats.Real_T(b)
                Next
            Else
                For b = 1 To 36
                    glBattersDB(batter).Stats.Real_T(b) = glBattersDB(batter).Stats.Real_S(b)
                Next
            End If

            ' The fielding arrays for slots 0 to 9, rows 1 to 20, follow the same Real_T(38) rule.
            For d As Integer = 0 To 9
                If glBattersDB(batter).Stats.Real_T(38) = 1 Then
                    For f As Integer = 1 To 20
                        glBattersDB(batter).Stats.RealF_S(f, d) = glBattersDB(batter).Stats.RealF_T(f, d)
                    Next
                Else
                    For f As Integer = 1 To 20
                        glBattersDB(batter).Stats.RealF_T(f, d) = glBattersDB(batter).Stats.RealF_S(f, d)
                    Next
                End If
            Next
        Next
        ' Pitchers get the same renumbering and Real_T/Real_S sync, without fielding arrays.
        For pitcher = 1 To glPitchersDB.Count - 1
            glPitchersDB(pitcher).id = pitcher
            If glPitchersDB(pitcher).Stats.Real_T(38) = 1 Then
                For p = 1 To 36
                    glPitchersDB(pitcher).Stats.Real_S(p) = glPitchersDB(pitcher).Stats.Real_T(p)
                Next
            Else
                For p = 1 To 36
                    glPitchersDB(pitcher).Stats.Real_T(p) = glPitchersDB(pitcher).Stats.Real_S(p)
                Next
            End If
        Next

        glData.InputTB.Text = "Setting Up Season"
        glData.InputTB.Refresh()
        ' Each batter's profile receives the player's UIDS value.
        For batter = 1 To glBattersDB.Count - 1
            glBattersDB(batter).Profile.UIDS = glBattersDB(batter).UIDS
        Next
        ' This loop walks the pitcher list, reusing the batter counter.
        For batter = 1 To glPitchersDB.Count - 1
            glPitchersDB(batter).Profile.UIDS = glPitchersDB(batter).UIDS
        Next

        'Set Trades to 0
        glSeasonOptions.Trades = 0
        ' Every team is marked drafted. Its win-loss record, rotation and closer slots 0 to 5, and
        ' Real_B, Real_P and Real_F totals are zeroed.
        For Team As Integer = 1 To glTeamsDB.Count - 1
            glTeamsDB(Team).Drafted = True
            glTeamsDB(Team).W = 0
            glTeamsDB(Team).l = 0

            For d As Integer = 0 To 5
                glTeamsDB(Team).Rotation(d) = 0
                glTeamsDB(Team).Closer(d) = 0
            Next

            For p As Integer = 0 To 40
                glTeamsDB(Team).Real_B(p) = 0
                glTeamsDB(Team).Real_P(p) = 0
            Next
            For d As Integer = 0 To 20
                For f As Integer = 0 To 10
                    glTeamsDB(Team).Real_F(d, f) = 0
                Next
            Next
        Next

        ' Clearing the Draft flag means the save below records the draft as finished, the opposite
        ' of what Draft_Save stores.
        glSeasonOptions.Draft = False
        glData.InputTB.Text = "Creating UIDs"
        ' A league draft rebuilds the whole season, while a single-team draft skips all of this
        ' and only exports the team.
        If glDraft.SingleTeam = False Then
            'Erase draft replacement information so it doesn't screw up the discovery templates.
            glODRDB.Clear()
            glRLUDB.Clear()
            glTradesDB.Clear()
            glTransactionsDB.Clear()
            glBatCardsDB.Clear()
            glPitchCardsDB.Clear()
            ' Real lineups and real transactions are switched off along with clearing their data.
            glSeasonOptions.RealLU = False
            glSeasonOptions.RealTrans = False


            ' These setup steps run in this order and before ResetSeason, working on the pruned
            ' and renumbered player lists.
            Create_Exhibition.SetUID()
            Legacy_ConvertV3.SetErrorBands()
            file_LoadSaveSeason.SetRealTotals()
            Create_CrossEra.CrossEra()
            Legacy_ConvertV3.SetNewSeasonStuff()

            glData.InputTB.Text = "Final Reset"
            glData.InputTB.Refresh()
            Season_Reset.ResetSeason(False)

            ' Usage is set after ResetSeason and before LoadSaveSeason, so the saved season
            ' carries the new profile values. Modes 0 to 2 share games through SetDraftUsage, and
            ' mode 3 copies each player's real stats directly.
            If mUsage < 3 Then
                SetDraftUsage()
            Else
                ' Mode 3: ScaleFG(1..9) take the real games from RealF_S(11, position),
                ' ScaleFG(10) takes LineupG(10, 0), and ScaleFG(0) holds the sum of those ten
                ' values. Pitchers take ScaleGS and ScaleIP straight from Real_S(4) and Real_S(8).
                For batterdb As Integer = 1 To glBattersDB.Count - 1
                    With glBattersDB(batterdb)
                        .Profile.ScaleFG(0) = 0
                        .Profile.ScalePA = .Stats.Real_S(18)
                        .TradePct = 0
                        For da As Integer = 1 To 9
                            .Profile.ScaleFG(da) = .Stats.RealF_S(11, da)
                            .Profile.ScaleFG(0) += .Stats.RealF_S(11, da)
                        Next
                        .Profile.ScaleFG(10) = .Stats.LineupG(10, 0)
                        .Profile.ScaleFG(0) += .Stats.LineupG(10, 0)
                    End With
                Next

                For pitcherdb As Integer = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(pitcherdb)
                        .Profile.ScaleGS = .Stats.Real_S(4)
                        .Profile.ScaleIP = .Stats.Real_S(8)
                        .TradePct = 0
                    End With
                Next
            End If
            file_LoadSaveSeason.LoadSaveSeason(False, False)
        Else
            ' Same usage step as the league branch, without any season rebuild.
            If mUsage < 3 Then
                SetDraftUsage()
            Else
                For batterdb As Integer = 1 To glBattersDB.Count - 1
                    With glBattersDB(batterdb)
                        .Profile.ScaleFG(0) = 0
                        .Profile.ScalePA = .Stats.Real_S(18)
                        .TradePct = 0
                        For da As Integer = 1 To 9
                            .Profile.ScaleFG(da) = .Stats.RealF_S(11, da)
                            .Profile.ScaleFG(0) += .Stats.RealF_S(11, da)
                        Next
                        .Profile.ScaleFG(10) = .Stats.LineupG(10, 0)
                        .Profile.ScaleFG(0) += .Stats.LineupG(10, 0)
                    End With
                Next

                For pitcherdb As Integer = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(pitcherdb)
                        .Profile.ScaleGS = .Stats.Real_S(4)
                        .Profile.ScaleIP = .Stats.Real_S(8)
                        .TradePct = 0
                    End With
                Next
            End If
            ExportSingleTeam()
        End If
        msg.Close()

        ' Clears and hides the draft panels and returns to the main screen, the same teardown
        ' Draft_Save performs.
        glSeasonW.g_Draft_Setup.Children.Clear()
        glSeasonW.g_Draft_Left.Children.Clear()
        glSeasonW.g_Draft_Top.Children.Clear()
        glSeasonW.dp_Draft.Visibility = Visibility.Collapsed
        SetMainSeasons(False)
        ShowMainScreenMenu(1)
    End Sub
    ''' <summary>
    ''' For each team, shares AI_Games games at positions 2 to 9, among starters, and at DH on teams
    ''' where isDHTeam is true, writing ScaleFG and ScaleGS. Mode 0, or a real total below AI_Games,
    ''' scales every player in proportion. Otherwise modes 1 and 2 sort by real games or by WAR and
    ''' fill from the front of the list until the cap. ScalePA and ScaleIP come straight from real
    ''' stats.
    ''' </summary>
    Sub SetDraftUsage()
        Dim totG As Integer = 0
        Dim MainGTot As Integer = 0
        Dim maint() As Integer
        Dim maing() As Integer
        Dim count As Integer = 0
        Dim notdone As Boolean = False
        ' All batter shares start at zero. ScaleFG(1) is not assigned later in this routine, so it
        ' stays zero.
        For batterdb As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(batterdb)
                .Profile.ScaleFG(0) = 0
                .Profile.ScalePA = .Stats.Real_S(18)
                .TradePct = 0
                For b As Integer = 0 To 10
                    .Profile.ScaleFG(b) = 0
                Next
            End With
        Next

        ' ScaleGS starts at zero, so pitchers with no Real_S(4) keep zero.
        For pitcherdb As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(pitcherdb)
                .Profile.ScaleGS = 0
                .Profile.ScaleIP = .Stats.Real_S(8)
                .TradePct = 0
            End With
        Next

        For Team As Integer = 1 To glTeamsDB.Count - 1
            ' maint and maing are parallel 1-based arrays holding the DB index of each team player
            ' with games at this position and those games. totG is their sum.
            For posit As Integer = 2 To 9
                ReDim maint(0)
                totG = 0
                ReDim maing(0)
                count = 0
                For batter As Integer = 1 To glBattersDB.Count - 1
                    With glBattersDB(batter)
                        If .Team = Team Then
                            If .Stats.RealF_S(11, posit) > 0 Then
                                count += 1
                                totG += .Stats.RealF_S(11, posit)
                                ReDim Preserve maint(count)
                                ReDim Preserve maing(count)
                                maint(count) = batter
                                maing(count) = .Stats.RealF_S(11, posit)
                            End If
                        End If
                    End With
                Next
                ' Bubble sort: any swap sets notdone to False and forces another pass, so the loop
                ' ends after a pass with no swaps. Mode 1 orders by games descending and mode 2 by
                ' WAR descending. Mode 0 never swaps and keeps list order.
                Do
                    notdone = True
                    For batter As Integer = 1 To count - 1
                        Dim swap As Boolean = False
                        Select Case mUsage
                            'Case 0 do nothing
                            Case 1
                                If maing(batter) < maing(batter + 1) Then swap = True
                            Case 2
                                If glBattersDB(maint(batter)).WAR < glBattersDB(maint(batter + 1)).WAR Then swap = True
                        End Select
                        If swap = True Then
                            notdone = False
                            Dim temp As Integer = maint(batter)
                            maint(batter) = maint(batter + 1)
                            maint(batter + 1) = temp
                            temp = maing(batter)
                            maing(batter) = maing(batter + 1)
                            maing(batter + 1) = temp
                        End If
                    Next
                Loop Until notdone = True
                'real usage is greater than draft games.
                Dim rest As Integer = 0
                ' Positions with no qualifying player are skipped and hand out no games.
                If count > 0 Then
                    ' Proportional branch. Each share is maing times AI_Games / totG, converted to
                    ' Integer with round-half-to-even. The total is then corrected one game at a
                    ' time on randomly chosen players. Example: AI_Games 50 and games 33, 33, 34
                    ' give a ratio of 0.5 and shares of 16, 16 and 17. These total 49, so one
                    ' random player gains a game.
                    If totG < glDraft.AI_Games Or mUsage = 0 Then
                        Dim ratio As Single = glDraft.AI_Games / totG
                        'real usage is less than draft games
                        For batter As Integer = 1 To count
                            Dim temp As Integer = maing(batter) * ratio
                            rest += temp
                            glBattersDB(maint(batter)).Profile.ScaleFG(posit) = temp
                            glBattersDB(maint(batter)).Profile.ScaleFG(0) += temp
                        Next
                        Dim Thistot As Integer = 0
                        For batter As Integer = 1 To count
                            Thistot += glBattersDB(maint(batter)).Profile.ScaleFG(posit)
                        Next
                        ' rest is recomputed here as the signed gap from AI_Games; the running sum
                        ' built above is discarded.
                        rest = Thistot - glDraft.AI_Games
                        If rest > 0 Then
                            Do
                                Dim batter As Integer = fRand(count)
                                glBattersDB(maint(batter)).Profile.ScaleFG(posit) -= 1
                                glBattersDB(maint(batter)).Profile.ScaleFG(0) -= 1
                                rest -= 1
                            Loop Until rest = 0
                        End If
                        If rest < 0 Then
                            Do
                                Dim batter As Integer = fRand(count)
                                glBattersDB(maint(batter)).Profile.ScaleFG(posit) += 1
                                glBattersDB(maint(batter)).Profile.ScaleFG(0) += 1
                                rest += 1
                            Loop Until rest = 0
                        End If
                    Else
                        ' Greedy branch for modes 1 and 2 when real games cover AI_Games: players
                        ' take their real games in sorted order until the cap is reached. Example:
                        ' AI_Games 100 and sorted games 80, 40, 10 give 80, 20 and 0.
                        rest = 0
                        For batter As Integer = 1 To count
                            Dim newg As Integer = maing(batter)
                            If rest + newg > glDraft.AI_Games Then newg = glDraft.AI_Games - rest
                            rest += newg
                            glBattersDB(maint(batter)).Profile.ScaleFG(posit) = newg
                            glBattersDB(maint(batter)).Profile.ScaleFG(0) += newg
                        Next
                    End If
                End If
            Next
            '***** Pitcher starters
            totG = 0
            ' Starters follow the same gather, sort and share steps, using Real_S(4) as games and
            ' writing ScaleGS. Pitchers add nothing to a ScaleFG total.
            ReDim maint(0)
            ReDim maing(0)
            count = 0
            For pitcher As Integer = 1 To glPitchersDB.Count - 1
                With glPitchersDB(pitcher)
                    If .Team = Team Then
                        If .Stats.Real_S(4) > 0 Then
                            count += 1
                            totG += .Stats.Real_S(4)
                            ReDim Preserve maint(count)
                            ReDim Preserve maing(count)
                            maint(count) = pitcher
                            maing(count) = .Stats.Real_S(4)
                        End If
                    End If
                End With
            Next
            Do
                notdone = True
                For pitcher As Integer = 1 To count - 1
                    Dim swap As Boolean = False
                    Select Case mUsage
                        'Case 0 do nothing
                        Case 1
                            If maing(pitcher) < maing(pitcher + 1) Then swap = True
                        Case 2
                            If glPitchersDB(maint(pitcher)).WAR < glPitchersDB(maint(pitcher + 1)).WAR Then swap = True
                    End Select
                    If swap = True Then
                        notdone = False
                        Dim temp As Integer = maint(pitcher)
                        maint(pitcher) = maint(pitcher + 1)
                        maint(pitcher + 1) = temp
                        temp = maing(pitcher)
                        maing(pitcher) = maing(pitcher + 1)
                        maing(pitcher + 1) = temp
                    End If
                Next
            Loop Until notdone = True
            'real usage is greater than draft games.
            Dim rest1 As Integer = 0
            ' Same proportional and greedy rules as for fielders, but temp and newg are Single
            ' here. The correction total is read back from ScaleGS as stored.
            If totG < glDraft.AI_Games Or mUsage = 0 Then
                Dim ratio As Single = glDraft.AI_Games / totG
                'real usage is less than draft games
                For pitcher As Integer = 1 To count
                    Dim temp As Single = maing(pitcher) * ratio
                    rest1 += temp
                    glPitchersDB(maint(pitcher)).Profile.ScaleGS = temp
                Next
                Dim Thistot As Integer = 0
                For pitcher As Integer = 1 To count
                    Thistot += glPitchersDB(maint(pitcher)).Profile.ScaleGS
                Next
                rest1 = Thistot - glDraft.AI_Games
                If rest1 > 0 Then
                    Do
                        Dim pitcher As Integer = fRand(count)
                        glPitchersDB(maint(pitcher)).Profile.ScaleGS -= 1
                        rest1 -= 1
                    Loop Until rest1 = 0
                End If
                If rest1 < 0 Then
                    Do
                        Dim pitcher As Integer = fRand(count)
                        glPitchersDB(maint(pitcher)).Profile.ScaleGS += 1
                        rest1 += 1
                    Loop Until rest1 = 0
                End If
            Else
                rest1 = 0
                For pitcher As Integer = 1 To count
                    Dim newg As Single = maing(pitcher)
                    If rest1 + newg > glDraft.AI_Games Then newg = glDraft.AI_Games - rest1
                    rest1 += newg
                    glPitchersDB(maint(pitcher)).Profile.ScaleGS = newg
                Next
            End If

            ' DH games must come after the position loop because they depend on each player's
            ' ScaleFG(0) total.
            If isDHTeam(Team) = True Then
                ReDim maint(0)
                ReDim maing(0)
                totG = 0
                count = 0
                rest1 = 0
                For batter As Integer = 1 To glBattersDB.Count - 1
                    With glBattersDB(batter)
                        If .Team = Team Then
                            ' Remaining games are Real_S(18) less 4.25 per assigned fielding game,
                            ' divided by 4.25 and capped by the games the player still has free.
                            ' Example: Real_S(18) 500, ScaleFG(0) 100 and AI_Games 150 give left
                            ' 75. That yields 75 / 4.25 = 17.6, rounded to 18, against 50 free
                            ' games, so 18.
                            Dim left As Integer = .Stats.Real_S(18) - (.Profile.ScaleFG(0) * 4.25)
                            Dim games As Integer = left / 4.25
                            Dim totgames As Integer = glDraft.AI_Games - .Profile.ScaleFG(0)
                            If totgames < games Then games = totgames
                            If games > 0 Then
                                count += 1
                                ReDim Preserve maint(count)
                                maint(count) = batter
                                ReDim Preserve maing(count)
                                maing(count) = games
                            End If
                        End If
                    End With
                Next
                ' Candidates are sorted by Real_S(26) descending, whatever mUsage is, and then
                ' filled greedily up to AI_Games as in the position branch.
                Do
                    notdone = True
                    For batter As Integer = 1 To count - 1
                        Dim swap As Boolean = False
                        If glBattersDB(maint(batter)).Stats.Real_S(26) < glBattersDB(maint(batter + 1)).Stats.Real_S(26) Then swap = True
                        If swap = True Then
                            notdone = False
                            Dim temp As Integer = maint(batter)
                            maint(batter) = maint(batter + 1)
                            maint(batter + 1) = temp
                            temp = maing(batter)
                            maing(batter) = maing(batter + 1)
                            maing(batter + 1) = temp
                        End If
                    Next
                Loop Until notdone = True
                'real usage is greater than draft games.
                Dim rest As Integer = 0.0
                For batter As Integer = 1 To count
                    Dim newg As Integer = maing(batter)
                    If rest + newg > glDraft.AI_Games Then newg = glDraft.AI_Games - rest
                    rest += newg
                    glBattersDB(maint(batter)).Profile.ScaleFG(10) = newg
                    glBattersDB(maint(batter)).Profile.ScaleFG(0) += newg
                Next
            End If
        Next
    End Sub


    ''' <summary>
    ''' Marks the draft started, freezes the current Order into StoreOrder (which Draft_ReStart
    ''' later restores), and frees every player. StartsRatio compares real starts to league games:
    ''' 3000 total starts, 20 teams and AI_Games 150 give 3000 / 20 / 150 = 1.
    ''' </summary>
    Sub StartDraft()
        Dim TotalStarts As Integer = 0
        With glDraft
            .Started = True
            .Pick = 1
            .StoreOrder.Clear()
            .StoreOrder.Add(0)
            For Team As Integer = 1 To glTeamsDB.Count - 1
                .StoreOrder.Add(.Order(Team))
            Next
            'the 1st two steps reset but don't affect the order of teams picking etc.
            For Player As Integer = 1 To glBattersDB.Count - 1
                glBattersDB(Player).Team = 0
                glBattersDB(Player).DraftRound = 0
                glBattersDB(Player).DraftPick = 0
                glBattersDB(Player).DraftRole = 0
            Next
            For Player As Integer = 1 To glPitchersDB.Count - 1
                TotalStarts += glPitchersDB(Player).Stats.Real_S(4)
                glPitchersDB(Player).Team = 0
                glPitchersDB(Player).DraftRole = 0
            Next
            .StartsRatio = TotalStarts / (glTeamsDB.Count - 1) / glDraft.AI_Games
        End With
    End Sub


    ''' <summary>
    ''' Saves an unfinished draft. Draft is set True so the saved season keeps the draft state, then
    ''' the screen is torn down the same way CompleteDraft does it.
    ''' </summary>
    Public Sub Draft_Save(sender As Object, e As RoutedEventArgs)
        e.Handled = True

        'Finish off the Draft, save the results so AI works for sodmeoen else when you hit the draft again.
        glSeasonOptions.Draft = True
        file_LoadSaveSeason.LoadSaveSeason(False, False)

        glSeasonW.g_Draft_Setup.Children.Clear()
        glSeasonW.g_Draft_Left.Children.Clear()
        glSeasonW.g_Draft_Top.Children.Clear()
        glSeasonW.dp_Draft.Visibility = Visibility.Collapsed
        SetMainSeasons(False)
        ShowMainScreenMenu(1)
    End Sub

    ''' <summary>
    ''' Runs AIDraftPick with every team under AI and with both Auto and AutoFinish set, then puts
    ''' back each team's own AI setting. AIStorage is 1-based like the team lists and has no
    ''' declared type.
    ''' </summary>
    Sub Draft_AutoRound(sender As Object, e As RoutedEventArgs)
        e.Handled = True

        Dim AIStorage(glTeamsDB.Count - 1)
        For cteam As Integer = 1 To glTeamsDB.Count - 1
            AIStorage(cteam) = glDraft.Teams(cteam).AI
            glDraft.Teams(cteam).AI = True
        Next
        glDraft.AutoFinish = True

        ' The stack panels are refreshed and the player grid hidden before the picks run.
        UpdateStack0()
        UpdateStack1(False)
        UpdateStack2()
        UpdateStack3()
        ShowLeftPanel()

        glSeasonW.g_Draft_Left.Children.Clear()
        glSeasonW.dg_Draft.Visibility = Visibility.Collapsed
        glSeasonW.dp_Draft.Refresh()

        ' Auto is set only here, not in Draft_AutoFinish, so it is the flag that tells the two
        ' runs apart.
        glDraft.Auto = True

        AIDraftPick()

        glDraft.Auto = False
        glDraft.AutoFinish = False
        ' Without restoring the saved flags, every team would stay AI-controlled after the auto
        ' run.
        For cteam As Integer = 1 To glTeamsDB.Count - 1
            glDraft.Teams(cteam).AI = AIStorage(cteam)
        Next

        'update your stacks but without using the filters
        ShowLeftPanel()
    End Sub

    ''' <summary>
    ''' Like Draft_AutoRound, but sets only AutoFinish and shows a progress window whose text block
    ''' goes into glData.InputTB while AIDraftPick runs.
    ''' </summary>
    Sub Draft_AutoFinish(sender As Object, e As RoutedEventArgs)
        e.Handled = True

        Dim AIStorage(glTeamsDB.Count - 1)
        glDraft.AutoFinish = True

        UpdateStack0()
        UpdateStack1(False)
        UpdateStack2()
        UpdateStack3()

        glSeasonW.g_Draft_Left.Children.Clear()
        glSeasonW.dg_Draft.Visibility = Visibility.Collapsed
        glSeasonW.dp_Draft.Refresh()

        'Get all the teams AI setting and turn it on for all
        For cteam As Integer = 1 To glTeamsDB.Count - 1
            AIStorage(cteam) = glDraft.Teams(cteam).AI
            glDraft.Teams(cteam).AI = True
        Next
        msg = New w_message
        With msg
            .Owner = glSeasonW
            .WindowStartupLocation = WindowStartupLocation.CenterOwner
            .SizeToContent = SizeToContent.Height
            .Width = glSeasonW.ActualWidth / 6
            Dim grd As New Grid
            .bdr_message.Child = grd
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(GetThickness(8))
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            SetGrid(grd, 3, 1, CSng(glSeasonW.ActualHeight / 30), "1")
            grd.Margin = New Thickness(4)
            grd.Background = Brushes.Transparent

            AddGridTB(grd, "Starting...", Brushes.Black, 1, 0, "CB", 12, 1, 1, "", "")
            glData.InputTB = CType(grd.Children(0), TextBlock)
        End With
        msg.Show()
        msg.Refresh

        AIDraftPick()

        glDraft.AutoFinish = False
        For cteam As Integer = 1 To glTeamsDB.Count - 1
            glDraft.Teams(cteam).AI = AIStorage(cteam)
        Next
        ' The progress window closes before the panels are redrawn.
        msg.Close()
        'update your stacks but without using the filters
        ShowTopPanel(False)
        ShowLeftPanel()
    End Sub

    ''' <summary>
    ''' Discards the draft in progress but keeps its settings, each team's AI flag and the pick
    ''' order saved in StoreOrder, then shows the start screen.
    ''' </summary>
    Sub Draft_ReStart(sender As Object, e As RoutedEventArgs)
        e.Handled = True


        Dim AIStorage(glTeamsDB.Count - 1) As Boolean
        Dim AIOrder(glTeamsDB.Count - 1) As Integer


        ' Only a league draft has a Draft.re4 file in the season folder to delete.
        If Not glDraft.SingleTeam Then
            Dim s As String = glUserPath & "seasons\" & Trim(glYear) & "\"
            KillFile(s & "Draft.re4")
        End If

        Dim SingleTeam = glDraft.SingleTeam
        Dim pDraftClicks = glDraft.ClickAI
        Dim pDraftDisplays = glDraft.DisplayAI
        Dim pDraftDelay = glDraft.DelayAI
        Dim pDraftType = glDraft.Type
        Dim pPoolName = glDraft.PoolName
        Dim pGames = glDraft.AI_Games
        Dim pPlayer = glDraft.SinglePlayer
        ' Team values are copied into 1-based arrays before glDraft is replaced, since the new
        ' object's lists are rebuilt from scratch.
        For batter As Integer = 1 To glTeamsDB.Count - 1
            AIOrder(batter) = glDraft.StoreOrder(batter)
            AIStorage(batter) = glDraft.Teams(batter).AI
        Next

        ' The new lists receive their index 0 placeholders first, so team n lands at index n.
        glDraft = New c_Draft
        glDraft.Teams.Clear()
        glDraft.Teams.Add(New c_DraftAI)
        glDraft.StoreOrder.Add(0)
        glDraft.Order.Add(0)
        'reset AI settings
        glDraft.Round = 1
        glDraft.Pick = 1
        For team As Integer = 1 To glTeamsDB.Count - 1
            glDraft.Teams.Add(New c_DraftAI)
            glDraft.Teams(team).AI = AIStorage(team)
            glDraft.StoreOrder.Add(AIOrder(team))
            glDraft.Order.Add(AIOrder(team))
        Next
        'readd original values for settings but started is set to false so the next reentry of the screen goes to the start page.
        glDraft.SingleTeam = SingleTeam
        glDraft.ClickAI = pDraftClicks
        glDraft.DisplayAI = pDraftDisplays
        glDraft.DelayAI = pDraftDelay
        glDraft.Type = pDraftType
        glDraft.AI_Games = pGames
        glDraft.PoolName = pPoolName
        glDraft.SinglePlayer = pPlayer

        glSeasonW.dp_mnumain.Visibility = Visibility.Visible
        glSeasonW.cmbDraftYear.Visibility = Visibility.Visible
        SetSTButton()
        glSeasonW.stkDraftRoster.Visibility = Visibility.Visible

        ' SetDraftStart rebuilds Order once more from the restored StoreOrder and resets Round and
        ' Pick.
        SetDraftStart()
        'Remove the player list as now there are no teamsnd team intros (for auto setup where there are also no teams to pick) so starting the draft directly creates the start screen.
        ShowDraftStart()
    End Sub
    ''' <summary>
    ''' Returns to the start screen without resetting any draft data.
    ''' </summary>
    Sub Draft_ReOrder(sender As Object, e As RoutedEventArgs)
        e.Handled = True

        ShowDraftStart()
    End Sub
End Module
