' Builds the substitution overlays drawn over the field canvas of the season window: bullpen
' lists, an eleven-day bullpen usage chart, pinch-hitter, pinch-runner and fielding-substitute
' lists, and a designated-hitter notice. Each Show routine first calls SetSubBorder, which locks
' the game controls through LockSub and empties the shared tab strip, header grid, body grid and
' footer stack. It then fills g_sub_header with titles, g_sub_body with one clickable row per
' candidate and stk_sub_footer with buttons, and outside full mode sizes and centres
' bdr_fieldborder on the canvas. Candidates are kept as 1-based arrays of roster indices and
' bubble-sorted in place by a key that differs per screen. The glSub flags (Full, Bat, Showing,
' ShowPitchers, ShowLineup) choose the team side, tabs, filters and footer buttons, and mDaysBack
' carries the schedule lookup from SetPitcherUsageSub to the usage chart.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Subs

    ''' <summary>
    ''' Filled by SetPitcherUsageSub and read by ShowBullpen's usage view. The first index is a day
    ''' offset plus 6, so slots 1 to 11 cover offsets -5 to 5 and slot 6 is the game's own day.
    ''' Column 0 holds the team game number of the first game found that day and column 1 that of a
    ''' second game; 0 means no game.
    ''' </summary>
    Private mDaysBack(,) As Integer

    ''' <summary>
    ''' Appends one row to g. A height of 0 or less leaves the new RowDefinition at the WPF default
    ''' of one star, so it shares leftover space; a positive height fixes it in device-independent
    ''' pixels. Callers address rows by position, so the number and order of these calls decide the
    ''' row numbers later passed to Grid.SetRow and AddGridTB.
    ''' </summary>
    Public Sub AddGridRow(ByRef g As Windows.Controls.Grid, Optional ByVal height As Integer = 0)
        Dim pGrid As New Windows.Controls.RowDefinition
        If height > 0 Then pGrid.Height = New System.Windows.GridLength(height)
        g.RowDefinitions.Add(pGrid)
    End Sub
    ''' <summary>
    ''' Hides the overlay border and removes from the field canvas the first Border whose Tag is
    ''' "sub" or "PC". At most one border goes per call.
    ''' </summary>
    Sub ClearFieldSub()
        glSeasonW.bdr_fieldborder.Visibility = Visibility.Collapsed
        With glSeasonW.cnvField
            ' The loop must exit right after a removal: Children shrinks by one, but the upper
            ' bound was fixed when the loop began, so carrying on would index past the end.
            For ii As Integer = 0 To .Children.Count - 1
                If .Children(ii).GetType().FullName = GetType(Border).FullName Then
                    Dim b As Border = .Children(ii)
                    If b.Tag = "sub" Or b.Tag = "PC" Then
                        .Children.Remove(.Children(ii))
                        Exit For
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Redraws the batter card for the side at Bat and the pitcher card for the other side (1 -
    ''' Bat), with the tired note and PitcherUp, before removing the first "PC" border from the
    ''' canvas. ClearFieldPCLite does the removal alone.
    ''' </summary>
    Sub ClearFieldPC()
        m_ShowCards.ShowBatCard(1, Library_Baseball.fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)

        Display_CardPitch.ShowPitchCard(1, Library_Baseball.fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id, fGetTiredNote(), Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)

        With glSeasonW.cnvField
            For ii As Integer = 0 To .Children.Count - 1
                If .Children(ii).GetType().FullName = GetType(Border).FullName Then
                    Dim b As Border = .Children(ii)
                    If b.Tag = "PC" Then
                        .Children.Remove(.Children(ii))
                        Exit For
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Removes only the first Border tagged "PC", leaving the cards as they are; it uses the same
    ''' early exit as ClearFieldSub for the same reason.
    ''' </summary>
    Sub ClearFieldPCLite()
        With glSeasonW.cnvField
            For ii As Integer = 0 To .Children.Count - 1
                If .Children(ii).GetType().FullName = GetType(Border).FullName Then
                    Dim b As Border = .Children(ii)
                    If b.Tag = "PC" Then
                        .Children.Remove(.Children(ii))
                        Exit For
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Hides the pitching options, icon strip and dice, and pushes the matchup and chartbook panels
    ''' to z-index -100 so they sit behind the overlay. The three glData flags record the locked
    ''' state. SetSubBorder calls this, so every overlay locks before it draws, and UnLockSub
    ''' restores these settings.
    ''' </summary>
    Sub LockSub()
        With glSeasonW
            .stk_pitchoptions.Visibility = Visibility.Hidden
            .stk_iconsnew.Visibility = Visibility.Hidden
            .grd_dice.Visibility = Visibility.Hidden
        End With
        Panel.SetZIndex(glSeasonW.bdr_matchup, -100)
        Panel.SetZIndex(glSeasonW.stk_Chartbook, -100)
        Panel.SetZIndex(glSeasonW.bdr_matchup, -100)
        Panel.SetZIndex(glSeasonW.stk_Chartbook, -100)
        glData.Lock = True
        glData.LockSub = True
        glData.UnLockSub = False
    End Sub
    ''' <summary>
    ''' Puts the panels back at z-index 1, shows the option stacks and dice again, and clears Lock
    ''' and LockSub while setting UnLockSub. The icon strip stays hidden while the current play's
    ''' Bunt flag is set.
    ''' </summary>
    Sub UnLockSub()
        With glSeasonW
            .stk_pitchoptions.Visibility = Visibility.Visible
            .stk_batoptions.Visibility = Visibility.Visible
            If Not glGame(glData.RTSGame).ThisPBP.Bunt Then .stk_iconsnew.Visibility = Visibility.Visible
            .grd_dice.Visibility = Visibility.Visible
        End With
        Panel.SetZIndex(glSeasonW.bdr_matchup, 1)
        Panel.SetZIndex(glSeasonW.stk_Chartbook, 1)
        Panel.SetZIndex(glSeasonW.bdr_matchup, 1)
        Panel.SetZIndex(glSeasonW.stk_Chartbook, 1)
        glData.Lock = False
        glData.LockSub = False
        glData.UnLockSub = True
    End Sub

    ''' <summary>
    ''' Returns the batting-order slot (1 to 9) of the fielding side's pitcher at PitchRoster index
    ''' ID, or 0 if he does not bat. It first finds the BatRoster index i whose UID equals the
    ''' pitcher's UID, then looks for the lineup slot whose BatStats entry has id i. Example: if the
    ''' UID matches BatRoster(14) and Lineup(9) points at a BatStats entry with id 14, the result is
    ''' 9.
    ''' </summary>
    Function GetLUPos(ByVal ID As Integer) As Integer
        GetLUPos = 0
        Dim esudex As Integer = 1 - glGame(glData.RTSGame).Bat
        For i As Integer = 1 To glGame(glData.RTSGame).glTeam(esudex).BatRoster.Count - 1
            If glGame(glData.RTSGame).glTeam(esudex).PitchRoster(ID).UID = glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).UID Then
                For ii As Integer = 1 To 9
                    If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(ii)).id = i Then
                        GetLUPos = ii
                        Exit For
                    End If
                Next
                ' The roster scan stops only once a slot has been found; a UID match that has no
                ' lineup slot lets the scan go on through later roster entries.
                If GetLUPos > 0 Then Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Shows the designated-hitter notice with Accept and Cancel buttons tagged DHAccept and
    ''' DHCancel. iH is a fortieth of the window height, so an 800-high window gives 20. That makes
    ''' the note row 100 high and the border 160.
    ''' </summary>
    Sub ShowLoseDH()
        SetSubBorder()
        Dim Note As String
        Note = "You have moved the DH position.  By rule, the pitcher will bat in the new designated batting slot.  If you have just placed a player in this slot, he will not be brought into the game."
        Dim iH As Integer = glSeasonW.ActualHeight / 40
        ' Both AddGridRow calls must run before RowDefinitions(1) is set further down, because row
        ' index 1 exists only after the second row is added.
        AddGridRow(glSeasonW.g_sub_header, iH)
        Display_Team.AddGridTB(glSeasonW.g_sub_header, "Designated Hitter", Brushes.Black, 0, 0, "CB", 12, 1, 1, "", "")
        AddGridRow(glSeasonW.g_sub_header, iH)
        glSeasonW.g_sub_header.ColumnDefinitions.Add(New Windows.Controls.ColumnDefinition())
        glSeasonW.g_sub_header.ColumnDefinitions(0).Width = New System.Windows.GridLength(glSeasonW.cnvField.ActualWidth / 2)
        Dim wp As New Windows.Controls.WrapPanel
        Dim t As New Windows.Controls.TextBlock

        With t
            .Foreground = Brushes.Black
            .Background = Brushes.Transparent
            .FontSize = GetFontSize(10, False)
            .VerticalAlignment = VerticalAlignment.Top
            .Text = Note
            .TextWrapping = TextWrapping.Wrap
            .TextTrimming = TextTrimming.None
            .VerticalAlignment = VerticalAlignment.Center
            .TextAlignment = TextAlignment.Left
        End With
        ' The note row, the TextBlock and its WrapPanel all get the same five-unit height so the
        ' wrapped text fills the row without being clipped.
        glSeasonW.g_sub_header.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 5)
        t.Height = iH * 5
        wp.Height = iH * 5
        wp.Children.Add(t)
        Windows.Controls.Grid.SetRow(wp, 1)
        glSeasonW.g_sub_header.Children.Add(wp)
        ' In g_fieldsub, rows 0 and 2 collapse to zero, row 1 takes the note height and row 3 one
        ' unit. This overrides the star height that SetSubBorder gave row 2.
        glSeasonW.g_fieldsub.RowDefinitions(0).Height = New Windows.GridLength(0)
        glSeasonW.g_fieldsub.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 5)
        glSeasonW.g_fieldsub.RowDefinitions(2).Height = New Windows.GridLength(0)
        glSeasonW.g_fieldsub.RowDefinitions(3).Height = New Windows.GridLength(iH * 1)
        AddGridRow(glSeasonW.g_sub_header, iH)
        glSeasonW.stk_sub_footer.Children.Add(AddButton("Accept", "DHAccept", 3, 0, 3, True, False, False, False, 1, False, 0, 1, False, False, False))
        glSeasonW.stk_sub_footer.Children.Add(AddButton("Cancel", "DHCancel", 3, 0, 4, True, False, False, False, 1, False, 0, 1, False, False, False))
        Dim iW As Integer = glSeasonW.cnvField.ActualWidth / 2
        With glSeasonW.bdr_fieldborder
            .Height = iH * 8
            ' The top edge sits at 10% of the canvas height. The left edge centres a width of iW,
            ' which is half the canvas width, so it lands at a quarter of the canvas width.
            ' Z-index 999 lifts the border above the 100 set by SetSubBorder.
            .SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight * 0.1)
            .SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth / 2 - iW / 2)
            Panel.SetZIndex(glSeasonW.bdr_fieldborder, 999)
            .Visibility = Windows.Visibility.Visible
        End With
    End Sub
    ''' <summary>
    ''' Lists the bench pitchers of one side, either as a stats table (glSub.Showing = 1) or as a
    ''' day-by-day usage chart (Showing = 2). Clicking a row goes to subPitcherSel.
    ''' </summary>
    Sub ShowBullpen()

        SetSubBorder()

        Dim ShowGrid As Boolean = False
        ' The side starts as the fielding team (1 - Bat) and flips to the batting team when
        ' glSub.Bat is set. SetPitcherUsageSub repeats this choice so its schedule data matches.
        Dim esudex As Integer = 1 - glGame(glData.RTSGame).Bat
        If glSub.Bat Then esudex = (1 - esudex)

        Dim a As Integer = Library_Baseball.fGetDayNumber(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month)
        Dim b As Integer = glTeamGamesDB(glGA(glData.RTSGame).Team(esudex).id).Games(glGame(glData.RTSGame).Team(esudex).TeamGameNo + 1)
        If b > 0 Then
            Dim gamenobackup As Integer = Library_Baseball.fGetDayNumber(glScheduleDB(b).Day, glScheduleDB(b).Month)
        End If
        Dim pCt As Integer = 0
        Dim sPlayer() As Integer = New Integer(0) {}
        ' Collects the PitchRoster indices (starting at 1) of pitchers not in the game into
        ' sPlayer(1..pCt); sPlayer(0) is never used. In full mode the pitcher recorded in
        ' glSub.OldPitcher is left out as well.
        For i = 1 To glGame(glData.RTSGame).glTeam(esudex).PitchRoster.Count - 1
            If Not glGame(glData.RTSGame).glTeam(esudex).PitchRoster(i).InGame Then
                If Not (glSub.Full And glSub.OldPitcher = i) Then
                    pCt += 1
                    ReDim Preserve sPlayer(pCt)
                    sPlayer(pCt) = i
                End If
            End If
        Next

        ' Splitting on "*" gives 13 titles, one per column. Column 3 is blank, and the doubled GR
        ' and IP titles are told apart by the "Rep" and "Act" row placed above them.
        Dim Stats As String() = Split("Name*Thr*R**GR*GR*IP*IP*ERA*WHP*SV*ST*B", "*")
        ' Both units scale with the window: 1440 wide gives iW 40, and 880 high gives iH 20.
        Dim iW As Integer = glSeasonW.ActualWidth / 36.0
        Dim iH As Integer = glSeasonW.ActualHeight / 44.0

        ' Header and body get identical 13-column layouts so each body cell lines up under its
        ' title. Column 0 is three units wide, and column 3 shrinks to 0.2 units only in the stats
        ' view.
        For i As Integer = 0 To 12 Step 1
            Dim Col As New Windows.Controls.ColumnDefinition
            With Col
                If i = 0 Then
                    .Width = New System.Windows.GridLength(iW * 3)
                ElseIf i = 3 And glSub.Showing = 1 Then
                    .Width = New System.Windows.GridLength(iW * 0.2)
                Else
                    .Width = New System.Windows.GridLength(iW)
                End If
            End With
            glSeasonW.g_sub_header.ColumnDefinitions.Add(Col)
        Next
        For i As Integer = 0 To 12 Step 1
            Dim Col As New Windows.Controls.ColumnDefinition
            With Col
                If i = 0 Then
                    .Width = New System.Windows.GridLength(iW * 3)
                ElseIf i = 3 And glSub.Showing = 1 Then
                    .Width = New System.Windows.GridLength(iW * 0.2)
                Else
                    .Width = New System.Windows.GridLength(iW)
                End If
            End With
            glSeasonW.g_sub_body.ColumnDefinitions.Add(Col)
        Next
        Dim PRowNum As Integer = 0
        glSeasonW.g_fieldsub.RowDefinitions(0).Height = New Windows.GridLength(0)
        ' Full mode shows tabs through SetFullSubStack and adds no title row, so the titles start
        ' at header row 0. Quick mode adds the team title first and starts them at row 1; PRowNum
        ' carries that starting row.
        If glSub.Full Then
            SetFullSubStack(False)
            glSeasonW.g_fieldsub.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 2.2)
            PRowNum = 0
        Else
            SetFullSubStack(True)
            AddGridRow(glSeasonW.g_sub_header, iH)
            Display_Team.AddGridTB(glSeasonW.g_sub_header, Trim(glTeamsDB(glGA(glData.RTSGame).Team(esudex).id).Name) _
            & " Bullpen", Brushes.Black, 0, 0, "CB", 12, 1, 13, "", "")
            If glSub.Showing = 2 Then
                glSeasonW.g_fieldsub.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 3.2)
            Else
                glSeasonW.g_fieldsub.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 3.2)
            End If
            PRowNum = 1
        End If
        glSeasonW.g_fieldsub.RowDefinitions(3).Height = New System.Windows.GridLength(iH)
        AddGridRow(glSeasonW.g_sub_header, iH)

        ' The usage view needs SetPitcherUsageSub to run before the loop reads mDaysBack. Column
        ' ii (1 to 11) is titled ii - 6, giving -5 to 5. A day with a game is titled in black and
        ' one without in gray, and a day with a second game also gets "DH" in the row above.
        If glSub.Showing = 2 Then
            AddGridRow(glSeasonW.g_sub_header, iH)

            SetPitcherUsageSub()

            For ii = 1 To 11
                If mDaysBack(ii, 0) > 0 Then
                    Display_Team.AddGridTB(glSeasonW.g_sub_header, Format(ii - 6, ""), Brushes.Black, PRowNum + 1, ii, "CB", 12, 1, 1, "", "")
                Else
                    Display_Team.AddGridTB(glSeasonW.g_sub_header, Format(ii - 6, ""), Brushes.Gray, PRowNum + 1, ii, "C", 12, 1, 1, "", "")
                End If
                If mDaysBack(ii, 1) > 0 Then
                    Display_Team.AddGridTB(glSeasonW.g_sub_header, "DH", Brushes.Black, PRowNum, ii, "CB", 12, 1, 1, "", "")
                End If
            Next
        Else
            ' In the stats view, "Rep" goes over columns 4 and 6 and "Act" over 5 and 7 to 10. The
            ' Stats titles then go one row lower.
            For ii As Integer = 0 To glSeasonW.g_sub_header.ColumnDefinitions.Count
                Select Case ii
                    Case 5, 7, 8, 9, 10
                        Display_Team.AddGridTB(glSeasonW.g_sub_header, "Act", Brushes.Black, PRowNum, ii, "RB", 12, 1, 1, "", "")
                    Case 4, 6
                        Display_Team.AddGridTB(glSeasonW.g_sub_header, "Rep", Brushes.Black, PRowNum, ii, "RB", 12, 1, 1, "", "")
                End Select
            Next
            PRowNum += 1
            AddGridRow(glSeasonW.g_sub_header, iH)
            For ii As Integer = 0 To glSeasonW.g_sub_header.ColumnDefinitions.Count - 1
                If ii = 0 Then
                    Display_Team.AddGridTB(glSeasonW.g_sub_header, Stats(ii), Brushes.Black, PRowNum, ii, "LB", 12, 1, 1, "", "")
                Else
                    Display_Team.AddGridTB(glSeasonW.g_sub_header, Stats(ii), Brushes.Black, PRowNum, ii, "RB", 12, 1, 1, "", "")
                End If
            Next
        End If
        ' Bubble sort of sPlayer(1..pCt): ReliefBonus high to low, with ties broken by Relief high
        ' to low, repeating passes until one makes no swap. A pitcher flagged InGame scores -99
        ' and sinks below the rest. Example: bonuses 0 then 2 are swapped so the bonus-2 pitcher
        ' leads; equal bonuses with reliefs 2 then 4 are swapped on relief.
        Dim warmok As Boolean = False
        Do
            warmok = True
            For i = 1 To pCt - 1
                Dim wChk As Boolean = False
                Dim wB As Integer = glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i)).ReliefBonus
                If glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i)).InGame Then wB = -99
                Dim wBb As Integer = glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i + 1)).ReliefBonus
                If glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i + 1)).InGame Then wBb = -99

                If wB < wBb Then wChk = True
                If wB = wBb Then
                    If glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i)).Relief < glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i + 1)).Relief Then wChk = True
                End If
                If wChk Then
                    Dim swap As Integer = sPlayer(i)
                    sPlayer(i) = sPlayer(i + 1)
                    sPlayer(i + 1) = swap
                    warmok = False
                End If
            Next
        Loop Until warmok

        ' PRowNum is reused for the body. It starts at -1 and is raised before each row is filled,
        ' so the first body row is 0.
        PRowNum = -1
        Dim ct = pCt
        For i As Integer = 1 To ct
            ' Pitchers flagged InGame sort last, so the "In Lineup" heading is inserted once, just
            ' above the first of them.
            If glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i)).InGame And ShowGrid = False Then
                ShowGrid = True
                AddGridRow(glSeasonW.g_sub_body, iH)
                PRowNum += 1
                Display_Team.AddGridTB(glSeasonW.g_sub_body, "In Lineup", Brushes.Black, PRowNum, 0, "LB", 12, 1, 8, "", "")
            End If
            AddGridRow(glSeasonW.g_sub_body, iH)
            PRowNum += 1
            Dim FaColor As Boolean = False
            Dim p As c_PitchersG = glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i))
            ' A FAT_Relief value of 1 at the team's current game number turns the row's text dark
            ' red and later adds "B" in column 12.
            If glPitchersDB(p.id).Profile.FAT_Relief(glGame(glData.RTSGame).Team(esudex).TeamGameNo) = 1 Then FaColor = True
            Dim tHead As String = ""
            ' Each row gets a nearly transparent Border (opacity 0.1) spanning every column
            ' beneath the text; odd rows are filled black, which gives faint striping. The Tag
            ' holds the PitchRoster index as text, so subPitcherSel can tell from its sender which
            ' pitcher was clicked.
            Dim pBdr As New Border
            pBdr.Background = Brushes.Transparent
            pBdr.Opacity = 0.1
            ' Any exception while building the tooltip is caught and dropped so that the row is
            ' still added.
            Try
                If glUserOptions.ToolTips And Not glSub.Bat Then
                    pBdr.ToolTip = GetToolTip("Left-Click", "Select player for substitution.", "Lineup Position", "click on lineup card to set position for sub")
                End If
            Catch ex As Exception
            End Try
            Dim CanSub As String = ""
            If i Mod 2 = 1 Then pBdr.Background = Brushes.Black
            ' The row whose index equals QuickSubID, the player currently chosen, gets "B"
            ' appended to every style code it passes to AddGridTB.
            If glGame(glData.RTSGame).QuickSubID = sPlayer(i) Then CanSub = "B"
            pBdr.BorderBrush = Brushes.Transparent
            pBdr.Tag = Format(sPlayer(i), "")
            Panel.SetZIndex(pBdr, 2)
            AddHandler pBdr.MouseDown, AddressOf subPitcherSel
            pBdr.VerticalAlignment = VerticalAlignment.Stretch
            pBdr.HorizontalAlignment = HorizontalAlignment.Stretch
            Windows.Controls.Grid.SetRow(pBdr, PRowNum)
            Windows.Controls.Grid.SetColumnSpan(pBdr, glSeasonW.g_sub_body.ColumnDefinitions.Count)
            glSeasonW.g_sub_body.Children.Add(pBdr)
            Dim ListColor As Brush = Brushes.Black
            If FaColor Then ListColor = Brushes.DarkRed
            Display_Team.AddGridTB(glSeasonW.g_sub_body, glUIDDB(p.UID).fName, ListColor, PRowNum, 0, "L" + CanSub, 12, 1, 1, "", "")
            If glSub.Showing = 1 Then
                ' Throws = 2 shows "L" and any other value "R"; Switch overrides both with "B".
                Dim phr As String = "R"
                If p.Throws = 2 Then phr = "L"
                If p.Switch Then phr = "B"
                Display_Team.AddGridTB(glSeasonW.g_sub_body, phr, ListColor, PRowNum, 1, "R" + CanSub, 12, 1, 1, "", "")
                ' The bonus in the narrow column 3 appears only when both Relief and ReliefBonus
                ' are positive.
                If p.Relief > 0 Then
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(p.Relief, ""), ListColor, PRowNum, 2, "R" + CanSub, 12, 1, 1, "", "")
                    If p.ReliefBonus > 0 Then
                        Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(p.ReliefBonus, ""), ListColor, PRowNum, 3, "LP" + CanSub, 12, 1, 1, "", "")
                    End If
                End If
                Dim arrow As Integer = 0
                Dim IP As Integer
                ' Looks for this team among the player's six team slots (TeamPT 0 to 5) and takes
                ' the matching glPTStatsP index. A result of 0 means no entry, and columns 4 and 6
                ' then stay empty.
                For ii = 0 To 5
                    If glUIDDB(p.UID).TeamPT(ii) = glGA(glData.RTSGame).Team(esudex).id Then
                        arrow = glUIDDB(p.UID).TeamPS(ii)
                        Exit For
                    End If
                Next
                If arrow > 0 Then
                    ' Data(11,0,0) is divided by 3 and truncated, so 47 gives 15 in column 6.
                    ' Column 4 then gets Data(5,0,0) minus Data(6,0,0).
                    IP = Int(glPTStatsP(arrow).Data(11, 0, 0) / 3)
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(IP, ""), ListColor, PRowNum, 6, "R" + CanSub, 12, 1, 1, "", "")
                    IP = glPTStatsP(arrow).Data(5, 0, 0) - glPTStatsP(arrow).Data(6, 0, 0)
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(IP, ""), ListColor, PRowNum, 4, "R" + CanSub, 12, 1, 1, "", "")
                End If

                ' Season figures under "Act": column 5 is Real_T(3) - Real_T(4), column 7 is
                ' Real_T(8) / 3 truncated, columns 8 and 9 come from fGetERAT and fGetWHIPT to two
                ' decimals, and column 10 is Real_T(7).
                With glPitchersDB(glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i)).id).Stats
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(3) - .Real_T(4), ""), ListColor, PRowNum, 5, "R" + CanSub, 12, 1, 1, "", "")
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(Int(.Real_T(8) / 3), ""), ListColor, PRowNum, 7, "R" + CanSub, 12, 1, 1, "", "")
                    tHead = Format(Library_Baseball.fGetERAT(glPitchersDB(glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i)).id).Stats), "#0.00")
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, tHead, ListColor, PRowNum, 8, "R" + CanSub, 12, 1, 1, "", "")
                    tHead = Format(Library_Baseball.fGetWHIPT(glPitchersDB(glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i)).id).Stats), "#0.00")
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, tHead, Brushes.Black, PRowNum, 9, "R" + CanSub, 12, 1, 1, "", "")
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(7), ""), ListColor, PRowNum, 10, "R" + CanSub, 12, 1, 1, "", "")
                End With
                If FaColor Then
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, "B", ListColor, PRowNum, 12, "R" + CanSub, 12, 1, 1, "", "")
                End If
                ' Column 11 shows the second field of the first NextStarters entry (1 to 10) whose
                ' first field equals this pitcher's id; it stays blank when none matches.
                For ii = 1 To 10
                    If glGame(glData.RTSGame).Team(esudex).NextStarters(ii, 0) = glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i)).id Then
                        Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(glGame(glData.RTSGame).Team(esudex).NextStarters(ii, 1), ""), ListColor, PRowNum, 11, "R" + CanSub, 12, 1, 1, "", "")
                        Exit For
                    End If
                Next

            Else

                ' Usage chart: a cell is drawn only for day columns that have a game
                ' (mDaysBack(ii,0) > 0). iA and iB are team game numbers used to index the
                ' pitcher's profile arrays, and iB is 0 when there is no second game.
                For ii As Integer = 1 To 11
                    'cycle through columns
                    Dim iA As Integer = mDaysBack(ii, 0)
                    Dim iB As Integer = mDaysBack(ii, 1)
                    If iA > 0 Then
                        Dim psa As c_PitchersDB = glPitchersDB(glGame(glData.RTSGame).glTeam(esudex).PitchRoster(sPlayer(i)).id)
                        Dim IAP As String = "-"
                        ' Past days (columns 1 to 5) show INJ(game,1) summed over both games of
                        ' the day and read as thirds of an inning. 7 gives "2.1", 6 gives "2", and
                        ' 0 leaves "-".
                        If ii < 6 Then
                            Dim IP As Integer = 0
                            Dim iRem As Integer = 0
                            Dim InjA As Integer = psa.Profile.INJ(iA, 1)
                            If iB > 0 Then InjA += psa.Profile.INJ(iB, 1)
                            If InjA > 0 Then
                                IP = Int(InjA / 3)
                                iRem = InjA - (IP * 3)
                                IAP = IP
                                If iRem > 0 Then IAP = IAP & "." & Format(iRem, "")
                            End If
                            Display_Team.AddGridTB(glSeasonW.g_sub_body, IAP, Brushes.Black, PRowNum, ii, "C" + CanSub, 12, 1, 1, "", "")
                        End If

                        ' Today and later days (columns 6 to 11) go to ShowAVBorder. The text is
                        ' "S" when the Starter flag is 1 for either game that day, and column 6
                        ' replaces it with the two-game innings total worked out as above.
                        If ii > 5 Then
                            IAP = ""
                            If psa.Profile.Starter(iA) = 1 Then
                                IAP = "S"
                            End If
                            If iB > 0 And psa.Profile.Starter(iB) = 1 Then IAP = "S"
                            If ii = 6 Then
                                'show total innings pitched last 2 days
                                Dim IP As Integer = 0
                                Dim iRem As Integer = 0
                                Dim InjA As Integer = psa.Profile.INJ(iA, 1)
                                If iB > 0 Then InjA += psa.Profile.INJ(iB, 1)
                                If InjA > 0 Then
                                    IP = Int(InjA / 3)
                                    iRem = InjA - (IP * 3)
                                    IAP = IP
                                    If iRem > 0 Then IAP = IAP & "." & Format(iRem, "")
                                End If
                            End If
                            'change pitcher status color based on injury
                            Dim IAPc As String = "G"
                            ' The status letter starts at "G", and each later check overwrites the
                            ' earlier ones, so their order sets precedence. Starter fatigue gives
                            ' "O" except today, reliever fatigue today gives "P", and FAT_Starter
                            ' = 2 gives "Y" except today. INJ(game,0) values 1, 2 and 3 then give
                            ' "R", "P" and "U" and win over all of these. QColor is 1 only for
                            ' starter fatigue without reliever fatigue, and only the first game of
                            ' the day (iA) is checked.
                            Dim npStarter As Boolean = psa.Profile.FAT_Starter(iA) > 0
                            If ii = 6 Then npStarter = False
                            Dim npReliever As Boolean = psa.Profile.FAT_Relief(iA) > 0
                            Dim QColor As Integer = 0
                            If npStarter And Not npReliever Then QColor = 1
                            If npStarter Then IAPc = "O"
                            If npReliever And ii = 6 Then IAPc = "P"
                            If psa.Profile.FAT_Starter(iA) = 2 And ii <> 6 Then IAPc = "Y"
                            If psa.Profile.INJ(iA, 0) = 1 Then IAPc = "R"
                            If psa.Profile.INJ(iA, 0) = 2 Then IAPc = "P"
                            If psa.Profile.INJ(iA, 0) = 3 Then IAPc = "U"
                            Display_Team_Availability.ShowAVBorder(glSeasonW.g_sub_body, PRowNum, ii, IAP, False, IAPc, iH * 0.9, 10, "", QColor, True)

                        End If
                        psa = Nothing
                    End If
                Next
            End If
            p = Nothing
        Next

        ' One more body row after the list holds an empty eight-column grid that spans the whole
        ' body.
        AddGridRow(glSeasonW.g_sub_body, iH)
        PRowNum += +1

        Dim gGrid As New Windows.Controls.Grid

        For ii = 0 To 7
            gGrid.ColumnDefinitions.Add(New Windows.Controls.ColumnDefinition())
        Next
        Windows.Controls.Grid.SetRow(gGrid, PRowNum)
        Windows.Controls.Grid.SetColumnSpan(gGrid, glSeasonW.g_sub_body.ColumnDefinitions.Count)
        glSeasonW.g_sub_body.Children.Add(gGrid)

        ' For Showing = 1 this equals the summed column widths: 13 columns times iW plus 1.2 iW is
        ' 14.2 units, the same as 3 + 0.2 + 11 × 1. With iW 40 that is 568, so on a 1000-wide
        ' canvas the left edge sits at 500 - 284 = 216.
        Dim iWidth As Integer = (glSeasonW.g_sub_body.ColumnDefinitions.Count * iW) + (iW * 1.2)

        ' In full mode the batting side gets only Close, while the fielding side gets Undo,
        ' Confirm (enabled when fSubNewOK returns True) and Cancel. Quick mode gets Sub, enabled
        ' once QuickSubID is positive, and Close.
        If glSub.Full Then
            If glSub.Bat Then
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Close", "SubClose", 3, 0, 4, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
            Else
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Undo", "SubNewUndo", 3, 0, 0, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Confirm", "SubNewOK", 3, 0, 0, fSubNewOK(), False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Cancel", "SubNewCancel", 3, 0, 4, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
            End If
        Else
            glSeasonW.stk_sub_footer.Children.Add(AddButton("Sub", "SubP", 3, 0, 3, Not glGame(glData.RTSGame).QuickSubID <= 0, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
            glSeasonW.stk_sub_footer.Children.Add(AddButton("Close", "SubClose", 3, 0, 4, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
        End If


        ' The border is sized and centred only in quick mode; in full mode its layout is left
        ' unchanged here.
        If glSub.Full = False Then
            With glSeasonW.bdr_fieldborder
                .Height = glSeasonW.cnvField.ActualHeight * 0.8
                .SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight * 0.1)
                .SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth / 2 - iWidth / 2)
                Panel.SetZIndex(glSeasonW.bdr_fieldborder, 999)
                .Visibility = Windows.Visibility.Visible
            End With
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds mDaysBack for the same side ShowBullpen lists. For each offset from -5 to 5 it
    ''' calls GetDaysBack with the game's day (Gm) and month (iM), then scans the schedule for
    ''' entries on that month and day in which the team plays on either side. Each match is stored
    ''' as the team's game number from fGetTeamGameNo: the first in column 0 and any later one in
    ''' column 1.
    ''' </summary>
    Sub SetPitcherUsageSub()
        Dim esudex As Integer = 1 - glGame(glData.RTSGame).Bat
        If glSub.Bat Then esudex = (1 - esudex)
        Dim Gm As Integer
        Dim iD, iM, a As Integer
        ' ReDim resets every entry to 0 on each call, so nothing is left over from an earlier
        ' screen.
        ReDim mDaysBack(11, 1)
        Gm = glScheduleDB(glGA(glData.RTSGame).id).Day
        iM = glScheduleDB(glGA(glData.RTSGame).id).Month
        iD = glGA(glData.RTSGame).Team(esudex).id
        ' Slot ii + 6 maps offset -5 to 1 and 0 to 6, matching the column numbers ShowBullpen
        ' uses.
        For ii = -5 To 5
            Display_GameSetup.GetDaysBack(ii, Gm, iM)
            For a = 1 To glScheduleDB.Count - 1
                ' The scan begins at schedule index 1 and stops at the first entry dated after the
                ' target day, so it depends on glScheduleDB being in date order.
                If glScheduleDB(a).Month > iM Or (glScheduleDB(a).Month = iM And glScheduleDB(a).Day > Gm) Then
                    Exit For
                End If
                If glScheduleDB(a).Month = iM Then
                    If glScheduleDB(a).Day = Gm Then

                        If glScheduleDB(a).Team(0) = iD Then
                            If mDaysBack(ii + 6, 0) = 0 Then
                                mDaysBack(ii + 6, 0) = Game_LoadUp.fGetTeamGameNo(iD, a)
                            Else
                                mDaysBack(ii + 6, 1) = Game_LoadUp.fGetTeamGameNo(iD, a)
                            End If
                        End If
                        If glScheduleDB(a).Team(1) = iD Then
                            If mDaysBack(ii + 6, 0) = 0 Then
                                mDaysBack(ii + 6, 0) = Game_LoadUp.fGetTeamGameNo(iD, a)
                            Else
                                mDaysBack(ii + 6, 1) = Game_LoadUp.fGetTeamGameNo(iD, a)
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' Builds the full-mode tab strip from tabs numbered 1 to 4, labelled by Stack(i - 1). When
    ''' fCannotSubPitcher returns True and glSub.Bat is off, the strip starts at tab 3, dropping
    ''' both bullpen tabs. BullpenOnly ends it at tab 2. If both apply, iStart 3 exceeds iEnd 2 and
    ''' no tab is added.
    ''' </summary>
    Public Sub SetFullSubStack(Optional ByVal BullpenOnly As Boolean = False)
        Dim Stack() As String = Split("Bullpen:Bullpen Usage:Bench Hitting:Bench Fielding", ":")
        Dim iStart As Integer = 1
        Dim iEnd As Integer = 4
        If fCannotSubPitcher() And Not glSub.Bat Then
            iStart = 3
        End If
        If BullpenOnly Then
            iEnd = 2
        End If
        For i As Integer = iStart To iEnd
            Dim c As Brush = Brushes.White
            Dim bg As Brush = New SolidColorBrush(glColours.Background)
            Dim fg As Brush = New SolidColorBrush(glColours.Background)
            ' The tab that matches glSub.Showing gets a white background and the theme colour in
            ' c. The others keep the theme background with a white c.
            If i = glSub.Showing Then
                c = New SolidColorBrush(glColours.Background)
                bg = Brushes.White
            End If
            glSeasonW.stk_fieldsub.Children.Add(Display_Team_Rotations.MenuBorder(Format(i, ""), Stack(i - 1), fg, bg, c, "FS", 0))
        Next
        ' On the bench tabs (Showing 3 and 4) the "+ Pitchers" and "+ Lineup" buttons are added as
        ' well, with glSub.ShowPitchers and glSub.ShowLineup passed in as their state.
        If glSub.Showing > 2 Then
            glSeasonW.stk_fieldsub.Children.Add(AddButton("+ Pitchers", "1", 89, 0, 0, True, glSub.ShowPitchers, False, False, 1, False, 0, 1, False, False, False))
            glSeasonW.stk_fieldsub.Children.Add(AddButton("+ Lineup", "2", 89, 0, 0, True, glSub.ShowLineup, False, False, 1, False, 0, 1, False, False, False))
        End If
        glSeasonW.stk_fieldsub.Height = glSeasonW.ActualHeight / 40.0
    End Sub

    ''' <summary>
    ''' True when roster index iB fills any of slots 1 to 9 of glSub.Lineup. With iB = 0 it is True
    ''' whenever a slot is still 0.
    ''' </summary>
    Function fInTempLU(ByVal iB As Integer) As Boolean
        fInTempLU = False
        For ii = 1 To 9
            If glSub.Lineup(ii) = iB Then
                fInTempLU = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same search as fInTempLU, except that empty (zero or negative) slots are skipped, so an iP
    ''' of 0 always returns False.
    ''' </summary>
    Function fGetInSubLU(ByVal iP As Integer) As Boolean
        fGetInSubLU = False
        Dim esudex = 1 - glGame(glData.RTSGame).Bat
        If glSub.Bat Then esudex = 1 - esudex
        For ii As Integer = 1 To 9
            If glSub.Lineup(ii) > 0 Then
                If glSub.Lineup(ii) = iP Then
                    fGetInSubLU = True
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Lists pinch hitters. Clicking a row goes to subPHSel, but rows for players already in the
    ''' temporary lineup are shown in gray and are not clickable.
    ''' </summary>
    Sub ShowSubPH()

        SetSubBorder()

        ' The side is the batting team (Bat), except in full mode when glSub.Bat is off, where it
        ' flips to the other team.
        Dim esudex As Integer = glGame(glData.RTSGame).Bat
        If glSub.Full And glSub.Bat = False Then esudex = (1 - esudex)
        'get pinch hitters
        Dim pCt As Integer = 0, sPlayer() As Integer = New Integer(0) {}, sFN() As Integer = New Integer(0) {}
        ' A player qualifies if he is not in the game, or, in full mode with ShowLineup on, if he
        ' is in the temporary lineup. Pure pitchers (fIsPitcher but not fIsBoth) also need
        ' ShowPitchers. In full mode with ShowLineup off, anyone in the temporary lineup is
        ' dropped. sFN grows alongside sPlayer and holds zeros.
        For i = 1 To glGame(glData.RTSGame).glTeam(esudex).BatRoster.Count - 1
            Dim b As Boolean = fGetInSubLU(i)
            If Not glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).InGame Or (b And glSub.Full And glSub.ShowLineup) Then
                Dim bP As Boolean = (Library_Baseball.fIsPitcher(glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).ID, False, False) And Not Library_Baseball.fIsBoth(glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).ID))
                If Not bP Or glSub.ShowPitchers Then
                    If Not (glSub.Full And fInTempLU(i) And Not glSub.ShowLineup) Then

                        pCt += 1
                        ReDim Preserve sPlayer(pCt)
                        sPlayer(pCt) = i
                        ReDim Preserve sFN(pCt)

                    End If
                End If
            End If
        Next
        ' There are 13 titles for 13 columns: columns 3 and 11 are blank spacers, and column 12
        ' lists the player's positions.
        Dim Stats As String() = Split("Name*Bats*Spd**AB*AB*BA*OBP*SLG*HR*SB**POS", "*")
        Dim iH As Integer = glSeasonW.ActualHeight / 40.0
        ' Column widths add up to 2 × 3 + 2 × 0.2 + 9 × 1 = 15.4 units, the figure used later to
        ' centre the border.
        Dim iW As Integer = glSeasonW.ActualWidth / 36.0
        'create columns
        For i As Integer = 0 To 12 Step 1
            Dim Col As New Windows.Controls.ColumnDefinition
            With Col
                If i = 0 Or i = 12 Then
                    .Width = New System.Windows.GridLength(iW * 3)
                ElseIf i = 3 Or i = 11 Then
                    .Width = New System.Windows.GridLength(iW * 0.2)
                Else
                    .Width = New System.Windows.GridLength(iW)
                End If
            End With
            glSeasonW.g_sub_header.ColumnDefinitions.Add(Col)
        Next
        For i As Integer = 0 To 12 Step 1
            Dim Col As New Windows.Controls.ColumnDefinition
            With Col
                If i = 0 Or i = 12 Then
                    .Width = New System.Windows.GridLength(iW * 3)
                ElseIf i = 3 Or i = 11 Then
                    .Width = New System.Windows.GridLength(iW * 0.2)
                Else
                    .Width = New System.Windows.GridLength(iW)
                End If
            End With
            glSeasonW.g_sub_body.ColumnDefinitions.Add(Col)
        Next
        Dim r As Boolean = False
        Dim RowCount As Integer = 0

        AddGridRow(glSeasonW.g_sub_header, iH)
        glSeasonW.g_fieldsub.RowDefinitions(0).Height = New Windows.GridLength(0)
        ' Quick mode puts the team title and a "+ Pitchers" button in header row 0 and moves the
        ' later titles down a row through RowCount; full mode uses the tab strip and no title.
        If glSub.Full Then
            SetFullSubStack(False)
            glSeasonW.g_fieldsub.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 2)
        Else

            Display_Team.AddGridTB(glSeasonW.g_sub_header, Trim(glTeamsDB(glGA(glData.RTSGame).Team(esudex).id).Name) _
            & " Pinch Hitters", Brushes.Black, RowCount, 0, "CB", 12, 1, 13, "", "")
            glSeasonW.g_sub_header.Children.Add(AddButton("+ Pitchers", "1", 89, 0, 0, True, glSub.ShowPitchers, False, False, 1, False, 0, 1, False, False, False))

            AddGridRow(glSeasonW.g_sub_header, iH)
            RowCount += 1
            glSeasonW.g_fieldsub.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 3)
        End If
        glSeasonW.g_fieldsub.RowDefinitions(3).Height = New System.Windows.GridLength(iH)

        ' "Rep" goes over column 4, the team-specific figure, and "Act" over the season figures in
        ' columns 5 to 10.
        For i = 0 To glSeasonW.g_sub_header.ColumnDefinitions.Count
            Select Case i
                Case 5 To 10
                    Display_Team.AddGridTB(glSeasonW.g_sub_header, "Act", Brushes.Black, RowCount, i, "RB", 12, 1, 1, "", "")
                Case 4
                    Display_Team.AddGridTB(glSeasonW.g_sub_header, "Rep", Brushes.Black, RowCount, i, "RB", 12, 1, 1, "", "")
            End Select
        Next

        AddGridRow(glSeasonW.g_sub_header, iH)
        RowCount += 1

        For i = 0 To glSeasonW.g_sub_header.ColumnDefinitions.Count - 1
            If i = 0 Or i = 12 Then
                Display_Team.AddGridTB(glSeasonW.g_sub_header, Stats(i), Brushes.Black, RowCount, i, "LB", 12, 1, 1, "", "")
            Else
                Display_Team.AddGridTB(glSeasonW.g_sub_header, Stats(i), Brushes.Black, RowCount, i, "RB", 12, 1, 1, "", "")
            End If
        Next
        ' Bubble sort by Real_T(19) + sFN, high to low, swapping sFN along with sPlayer.
        ' Real_T(19) is the figure shown under BA, so .301 sorts above .275.
        r = False
        Do
            r = True
            For i = 1 To pCt - 1
                If glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).MainID).Stats.Real_T(19) + sFN(i) <
                    glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i + 1)).MainID).Stats.Real_T(19) + sFN(i + 1) Then
                    Dim swap As Integer = sPlayer(i)
                    sPlayer(i) = sPlayer(i + 1)
                    sPlayer(i + 1) = swap
                    swap = sFN(i)
                    sFN(i) = sFN(i + 1)
                    sFN(i + 1) = swap
                    r = False
                End If
            Next
        Loop Until r
        ' Body rows start at -1 and are raised before use, so the first listed player is row 0.
        ' Each row uses the same striped, tagged Border as the bullpen list.
        RowCount = -1
        Dim ct2 As Integer = pCt
        Dim FullName As String
        For i As Integer = 1 To ct2
            'List a player for substitution on the bench
            AddGridRow(glSeasonW.g_sub_body, iH)

            RowCount += 1
            Dim Bat As c_BattersG = glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i))
            ' Players already placed in the temporary lineup are drawn in gray, and only the rest
            ' get the subPHSel handler.
            Dim GA As Boolean = fGetInSubLU(sPlayer(i))
            Dim LColor As Brush = Brushes.Black
            If GA Then LColor = Brushes.Gray
            FullName = ""
            Dim pBdr As New Border
            pBdr.Background = Brushes.Transparent
            Try
                If glUserOptions.ToolTips And Not glSub.Bat Then
                    pBdr.ToolTip = GetToolTip("Left-Click", "Select player for substitution.", "", "")
                End If
            Catch ex As Exception

            End Try
            pBdr.Opacity = 0.1
            Dim CanSub As String = ""
            If i Mod 2 = 1 Then pBdr.Background = Brushes.Black
            If glGame(glData.RTSGame).QuickSubID = sPlayer(i) Then CanSub = "B"
            pBdr.BorderBrush = Brushes.Transparent
            pBdr.Tag = Format(sPlayer(i), "")
            Panel.SetZIndex(pBdr, 2)
            If GA = False Then AddHandler pBdr.MouseDown, AddressOf subPHSel
            pBdr.VerticalAlignment = VerticalAlignment.Stretch
            pBdr.HorizontalAlignment = HorizontalAlignment.Stretch
            Windows.Controls.Grid.SetRow(pBdr, RowCount)
            Windows.Controls.Grid.SetColumnSpan(pBdr, glSeasonW.g_sub_body.ColumnDefinitions.Count)
            glSeasonW.g_sub_body.Children.Add(pBdr)
            FullName = glUIDDB(Bat.UID).fName
            If Library_Baseball.fIsPitcher(Bat.ID, False, False) Then FullName += " (p)"
            Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 0, "L" + CanSub, 12, 1, 1, "", "")
            ' Bats 1 shows "R", 3 shows "B", and any other value "L".
            FullName = "L"
            If Bat.Bats = 1 Then
                FullName = "R"
            ElseIf Bat.Bats = 3 Then
                FullName = "B"
            End If
            Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 1, "R" + CanSub, 12, 1, 1, "", "")
            ' The Spd column joins Speed with the Steal value, and the narrow column 3 shows Jump.
            FullName = Format(Bat.Speed, "") + Bat.Steal
            Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 2, "R" + CanSub, 12, 1, 1, "", "")
            Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(Bat.Jump, ""), LColor, RowCount, 3, "LP" + CanSub, 12, 1, 1, "", "")

            ' Finds the team among TeamBT(0 to 5) and takes the matching glPTStatsB index. Column
            ' 4 then shows Data(4,0,0) in black, and it stays empty when there is no match.
            Dim arrow As Integer = 0
            For ii = 0 To 5
                If glUIDDB(Bat.UID).TeamBT(ii) = glGA(glData.RTSGame).Team(esudex).id Then
                    arrow = glUIDDB(Bat.UID).TeamBS(ii)
                    Exit For
                End If
            Next
            If arrow > 0 Then
                Dim IB As Integer = glPTStatsB(arrow).Data(4, 0, 0)
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(IB, ""), Brushes.Black, RowCount, 4, "R" + CanSub, 12, 1, 1, "", "")
            End If

            ' Season columns 5 to 10 are Real_T(2), then Real_T(19), (20) and (21) to three
            ' decimals, then Real_T(7) and Real_T(9).
            With glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).ID).Stats
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(2), ""), LColor, RowCount, 5, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(19), "#.000"), LColor, RowCount, 6, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(20), "#.000"), LColor, RowCount, 7, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(21), "#.000"), LColor, RowCount, 8, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(7), ""), LColor, RowCount, 9, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(9), ""), LColor, RowCount, 10, "R" + CanSub, 12, 1, 1, "", "")
            End With

            FullName = ""
            Dim bp2 As c_BattersDB = Nothing
            ' Column 12 joins each position number 1 to 9 that has a positive Def rating, so
            ' ratings at 3 and 7 give "37".
            For ii As Integer = 1 To 9
                bp2 = glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).ID)
                If bp2.Fielding(ii).Def > 0 Then FullName += Format(ii, "")
                bp2 = Nothing
            Next
            Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 12, "L" + CanSub, 12, 1, 1, "", "")
            Bat = Nothing
        Next
        AddGridRow(glSeasonW.g_sub_body, iH)

        RowCount += +1
        Dim bUsed As Boolean = False
        ' BatterUp is a lineup slot, and Lineup(Sp) turns it into a BatStats index. bUsed is True
        ' when that batter's Field.POS is above 10 and he bats in DHSlot, which lowers ct from 7
        ' to 6.
        Dim Sp As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp

        Sp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(Sp)

        If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(Sp).Field.POS > 10 Then
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).DHSlot Then bUsed = True
        End If

        Dim gGrid As New Windows.Controls.Grid
        Dim ct As Integer = 7
        If bUsed = True Then ct = 6
        ' ct + 1 columns go into gGrid. ct also sets the footer positions in quick mode: PH at ct
        ' - 4 and Close at ct - 3, which is 3 and 4 normally and 2 and 3 when bUsed.
        For ii = 0 To ct
            gGrid.ColumnDefinitions.Add(New Windows.Controls.ColumnDefinition())
        Next

        If glSub.Full Then
            If glSub.Bat Then
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Close", "SubClose", 3, 0, ct - 3, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
            Else
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Undo", "SubNewUndo", 3, 0, 0, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Confirm", "SubNewOK", 3, 0, 0, fSubNewOK(), False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Cancel", "SubNewCancel", 3, 0, 4, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
            End If
        Else
            glSeasonW.stk_sub_footer.Children.Add(AddButton("PH", "SubP", 3, 0, ct - 4, Not glGame(glData.RTSGame).QuickSubID <= 0, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
            glSeasonW.stk_sub_footer.Children.Add(AddButton("Close", "SubClose", 3, 0, ct - 3, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
        End If
        ' This is 15.4 units, the summed column widths. With iW 40 it is 616, so the border's left
        ' edge sits 308 left of the canvas centre.
        iW = (iW * 15.4)

        If glSub.Full = False Then
            With glSeasonW.bdr_fieldborder
                .Height = glSeasonW.cnvField.ActualHeight * 0.8
                .SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight * 0.1)
                .SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth / 2 - iW / 2)
                Panel.SetZIndex(glSeasonW.bdr_fieldborder, 999)
                .Visibility = Windows.Visibility.Visible
            End With
        End If
    End Sub
    ''' <summary>
    ''' Returns where roster index sRos plays for the side in use. It first checks field positions 2
    ''' to 9 through fGetFielderID_New. If none matches, it falls back to the batting order and
    ''' returns the Field.POS of the last lineup slot whose BatStats ID equals sRos. The result is 0
    ''' when neither finds him, and ShowSubField treats results above 10 separately.
    ''' </summary>
    Function fInLineup(ByVal sRos As Integer) As Integer
        fInLineup = 0
        For i = 2 To 9
            If fGetFielderID_New(i) = sRos Then
                fInLineup = i
                Exit For
            End If
        Next
        Dim esudex = 1 - glGame(glData.RTSGame).Bat
        If glSub.Bat Then esudex = 1 - esudex
        ' The lineup scan has no early exit, so when several slots match, the last one decides the
        ' result.
        If fInLineup = 0 Then
            For i = 1 To 9
                If glGA(glData.RTSGame).Team(esudex).BatStats(glGame(glData.RTSGame).Team(esudex).Lineup(i)).ID = sRos Then
                    fInLineup = glGA(glData.RTSGame).Team(esudex).BatStats(glGame(glData.RTSGame).Team(esudex).Lineup(i)).Field.POS
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Reads which BatStats entry Team(side).Field(sPos) points to and returns that entry's id. The
    ''' side is chosen as in ShowBullpen: the fielding team, flipped when glSub.Bat is set.
    ''' </summary>
    Function fGetFielderID_New(ByVal sPos As Integer) As Integer 'get new fielder ID
        Dim x As Integer
        Dim esudex = 1 - glGame(glData.RTSGame).Bat
        If glSub.Bat Then esudex = (1 - esudex)
        x = glGame(glData.RTSGame).Team(esudex).Field(sPos)
        fGetFielderID_New = glGA(glData.RTSGame).Team(esudex).BatStats(x).id
    End Function
    ''' <summary>
    ''' Common reset before each overlay. It locks the game controls, drops the border's z-index to
    ''' 100, and empties the tab strip and footer. It also clears the rows, columns and children of
    ''' both grids. Callers must then rebuild columns and set rows 0, 1 and 3 of g_fieldsub, and
    ''' they can number header rows from 0 because all of them were cleared here.
    ''' </summary>
    Sub SetSubBorder()
        LockSub()

        With glSeasonW.bdr_fieldborder
            .Background = Brushes.Transparent
            .BorderBrush = Brushes.Black
            .BorderThickness = New Thickness(0)
            Panel.SetZIndex(glSeasonW.bdr_fieldborder, 100)
        End With

        ' Clearing the tab strip and footer here stops buttons and tabs from piling up when the
        ' user switches between screens.
        glSeasonW.stk_fieldsub.Children.Clear()
        glSeasonW.stk_sub_footer.Children.Clear()
        glSeasonW.stk_sub_footer.Orientation = Windows.Controls.Orientation.Horizontal
        glSeasonW.stk_sub_footer.HorizontalAlignment = Windows.HorizontalAlignment.Center
        ' Row 2 of g_fieldsub takes all remaining height (one star) unless a caller overrides it,
        ' as ShowLoseDH does.
        glSeasonW.g_fieldsub.RowDefinitions(2).Height = New System.Windows.GridLength(1, Windows.GridUnitType.Star)
        glSeasonW.g_fieldsub.Background = Brushes.White
        With glSeasonW.g_sub_header
            .Margin = New Thickness(6, 3, 6, 3)
            .RowDefinitions.Clear()
            .ColumnDefinitions.Clear()
            .Children.Clear()
            .Background = Brushes.White
        End With
        With glSeasonW.g_sub_body
            .Margin = New Thickness(6, 3, 6, 3)
            .RowDefinitions.Clear()
            .ColumnDefinitions.Clear()
            .Background = Brushes.White
            .Children.Clear()
        End With
        glSeasonW.g_sub_body.Background = Brushes.White
        glSeasonW.g_fieldsub1.RowDefinitions(0).Height = New System.Windows.GridLength(glSeasonW.ActualHeight / 40.0)
    End Sub
    ''' <summary>
    ''' Lists candidates for a fielding change, and clicking a row goes to subFieldSel. In quick
    ''' mode the target position is QuickSubType - 6, so 12 targets position 6. Full mode sets eSub
    ''' to 0 and ranks by RealF_T(1,0) instead.
    ''' </summary>
    Sub ShowSubField()

        SetSubBorder()

        ' The side is the fielding team, flipped when glSub.Bat is set.
        Dim esudex As Integer = 1 - glGame(glData.RTSGame).Bat
        If glSub.Bat Then esudex = 1 - esudex
        'get available fielders
        Dim pCt As Integer = 0
        Dim sPlayer() As Integer = New Integer(0) {}
        Dim sFN() As Integer = New Integer(0) {}
        ' The base filter is the same as for pinch hitters: bench players, pure pitchers only when
        ' ShowPitchers is on, and the temporary lineup handled according to ShowLineup.
        For i As Integer = 1 To glGame(glData.RTSGame).glTeam(esudex).BatRoster.Count - 1
            Dim AddPlayer As Boolean = False
            Dim GA2 As Boolean = fGetInSubLU(i)
            If Not glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).InGame Or (GA2 And glSub.Full And glSub.ShowLineup) Then
                Dim BP As Boolean = (Library_Baseball.fIsPitcher(glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).ID, False, False) And Not Library_Baseball.fIsBoth(glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).ID))
                If Not BP Or glSub.ShowPitchers Then
                    If Not (glSub.Full And fInTempLU(i) And Not glSub.ShowLineup) Then
                        AddPlayer = True
                    End If
                End If
            End If
            ' Quick mode also offers players already fielding at another position (fInLineup above
            ' 1 and not the target position), so they can be moved across.
            If Not glSub.Full Then
                Dim iLineup As Integer = fInLineup(i)
                If iLineup > 1 And iLineup <> glGame(glData.RTSGame).QuickSubType - 6 Then
                    'only if other position
                    AddPlayer = True
                End If
                ' A player whose fInLineup result is above 10 is dropped again if he bats in the
                ' PitcherSlot. He is also dropped unless fFielderGoneByPos returns True for the
                ' target position.
                If iLineup > 10 Then
                    'check for being taken out of lineup
                    For iL As Integer = 1 To 9
                        If glGA(glData.RTSGame).Team(esudex).BatStats(glGame(glData.RTSGame).Team(esudex).Lineup(iL)).ID = i Then
                            If iL = glGame(glData.RTSGame).Team(esudex).PitcherSlot Then
                                'still in lineup
                                AddPlayer = False
                                Exit For
                            End If
                        End If
                    Next
                    If Not Library_Baseball.fFielderGoneByPos(glGame(glData.RTSGame).QuickSubType - 6) Then
                        AddPlayer = False
                    End If
                End If
            End If
            If AddPlayer Then
                pCt += 1
                ReDim Preserve sPlayer(pCt)
                sPlayer(pCt) = i
                ReDim Preserve sFN(pCt)
            End If
        Next
        ' Columns 4 to 11 hold positions 2 to 9 (C through RF) at 1.2 units each, column 0 is
        ' three units, and columns 1 to 3 are one unit each.
        Dim Stats As String() = Split("Name*BA*gPos*G*C*1B*2B*3B*SS*LF*CF*RF", "*")
        Dim iW As Integer = glSeasonW.ActualWidth / 36.0
        Dim iH As Integer = glSeasonW.ActualHeight / 40.0
        'create columns
        For i As Integer = 0 To 11 Step 1
            Dim Col As New Windows.Controls.ColumnDefinition
            With Col
                If i = 0 Then
                    .Width = New System.Windows.GridLength(iW * 3)
                ElseIf i > 3 Then
                    .Width = New System.Windows.GridLength(iW * 1.2)
                Else
                    .Width = New System.Windows.GridLength(iW)
                End If
            End With
            glSeasonW.g_sub_header.ColumnDefinitions.Add(Col)
        Next
        For i As Integer = 0 To 11 Step 1
            Dim Col As New Windows.Controls.ColumnDefinition
            With Col
                If i = 0 Then
                    .Width = New System.Windows.GridLength(iW * 3)
                ElseIf i > 3 Then
                    .Width = New System.Windows.GridLength(iW * 1.2)
                Else
                    .Width = New System.Windows.GridLength(iW)
                End If
            End With
            glSeasonW.g_sub_body.ColumnDefinitions.Add(Col)
        Next
        Dim RowCount As Integer = 0

        Dim eSub As Integer = glGame(glData.RTSGame).QuickSubType - 6

        glSeasonW.g_fieldsub.RowDefinitions(0).Height = New Windows.GridLength(0)
        ' In full mode there is no title or "Replacing" row and no single target, so eSub is 0.
        ' Quick mode names the replaced position from QuickSubType - 6.
        If glSub.Full Then
            SetFullSubStack(False)
            eSub = 0
            glSeasonW.g_fieldsub.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 1.2)

        Else

            AddGridRow(glSeasonW.g_sub_header, iH)
            Display_Team.AddGridTB(glSeasonW.g_sub_header, Trim(glTeamsDB(glGA(glData.RTSGame).Team(esudex).id).Name) _
            & " Fielding Substitution", Brushes.Black, 0, 0, "CB", 12, 1, 13, "", "")
            glSeasonW.g_sub_header.Children.Add(AddButton("+ Pitchers", "1", 89, 0, 0, True, glSub.ShowPitchers, False, False, 1, False, 0, 1, False, False, False))

            AddGridRow(glSeasonW.g_sub_header, iH)
            Display_Team.AddGridTB(glSeasonW.g_sub_header, "Replacing " & Library_Baseball.fGetFieldPosShort(glGame(glData.RTSGame).QuickSubType - 6, False), Brushes.Black, 1, 0, "CB", 12, 1, 13, "", "")
            glSeasonW.g_fieldsub.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 3.2)

        End If
        glSeasonW.g_fieldsub.RowDefinitions(3).Height = New System.Windows.GridLength(iH)

        AddGridRow(glSeasonW.g_sub_header, iH)

        For i = 0 To glSeasonW.g_sub_header.ColumnDefinitions.Count - 1
            If i = 0 Then
                Display_Team.AddGridTB(glSeasonW.g_sub_header, Stats(i), Brushes.Black, 2, i, "LB", 12, 1, 1, "", "")
            ElseIf i > 3 Then
                Display_Team.AddGridTB(glSeasonW.g_sub_header, Stats(i), Brushes.Black, 2, i, "CB", 12, 1, 1, "", "")
            Else
                Display_Team.AddGridTB(glSeasonW.g_sub_header, Stats(i), Brushes.Black, 2, i, "RB", 12, 1, 1, "", "")
            End If
        Next
        ' Sort key per player, high first. Take his Def rating at eSub from BatRoster, invert it
        ' to 6 - Def for eSub 3 to 6, and multiply by 10; unrated players score 10 - fInLineup.
        ' Example at eSub 4: Def 2 gives 40, an unrated bench player 10, and an unrated player at
        ' position 7 gives 3. Full mode replaces both keys with RealF_T(1,0).
        Dim r As Boolean = False
        Do
            r = True
            For i = 1 To pCt - 1
                Dim p1 As Integer = glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).Fielding(eSub).Def
                If p1 > 0 Then If eSub > 2 And eSub < 7 Then p1 = 6 - p1
                p1 *= 10
                Dim t As Integer = fInLineup(sPlayer(i))
                If p1 = 0 Then p1 = 10 - t
                Dim p2 As Integer = glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i + 1)).Fielding(eSub).Def
                If p2 > 0 Then If eSub > 2 And eSub < 7 Then p2 = 6 - p2
                p2 *= 10
                t = fInLineup(sPlayer(i + 1))
                If p2 = 0 Then p2 = 10 - t
                If eSub = 0 Then
                    p1 = glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).MainID).Stats.RealF_T(1, 0)
                    p2 = glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i + 1)).MainID).Stats.RealF_T(1, 0)
                End If
                If p1 < p2 Then
                    Dim swap As Integer = sPlayer(i)
                    sPlayer(i) = sPlayer(i + 1)
                    sPlayer(i + 1) = swap
                    swap = sFN(i)
                    sFN(i) = sFN(i + 1)
                    sFN(i + 1) = swap
                    r = False
                End If
            Next
        Loop Until r
        ' The rows are built as in the pinch-hitter list; gray rows for players already in the
        ' temporary lineup get no subFieldSel handler.
        RowCount = -1
        Dim ct2 As Integer = pCt
        For i As Integer = 1 To ct2
            RowCount += 1
            AddGridRow(glSeasonW.g_sub_body, iH)
            Dim Bat As c_BattersG = glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i))
            Dim GA3 As Boolean = fGetInSubLU(sPlayer(i))
            Dim LColor As Brush = Brushes.Black
            If GA3 Then LColor = Brushes.Gray
            Dim FullName As String = ""
            Dim pBdr As New Border
            Try
                If glUserOptions.ToolTips And Not glSub.Bat Then
                    pBdr.ToolTip = GetToolTip("Left-Click", "Select player for substitution.", "", "")
                End If
            Catch ex As Exception

            End Try
            pBdr.Background = Brushes.Transparent
            pBdr.Opacity = 0.1
            Dim CanSub As String = ""
            If i Mod 2 = 1 Then pBdr.Background = Brushes.Black
            If glGame(glData.RTSGame).QuickSubID = sPlayer(i) Then CanSub = "B"
            pBdr.BorderBrush = Brushes.Transparent
            pBdr.Tag = Format(sPlayer(i), "")
            Panel.SetZIndex(pBdr, 2)
            If GA3 = False Then AddHandler pBdr.MouseDown, AddressOf subFieldSel
            pBdr.VerticalAlignment = VerticalAlignment.Stretch
            pBdr.HorizontalAlignment = HorizontalAlignment.Stretch
            Windows.Controls.Grid.SetRow(pBdr, RowCount)
            Windows.Controls.Grid.SetColumnSpan(pBdr, glSeasonW.g_sub_body.ColumnDefinitions.Count)
            glSeasonW.g_sub_body.Children.Add(pBdr)
            FullName = glUIDDB(Bat.UID).fName
            If Library_Baseball.fIsPitcher(Bat.ID, False, False) Then FullName += " (p)"
            Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 0, "L" + CanSub, 12, 1, 1, "", "")

            With glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).ID).Stats
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(19), "#.000"), LColor, RowCount, 1, "R" + CanSub, 12, 1, 1, "", "")
                ' Column 3 shows games at position eSub only when positive. Column 2 shows the
                ' short name of the position the player already holds, if any.
                If .RealF_T(1, eSub) > 0 Then
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.RealF_T(1, eSub), ""), LColor, RowCount, 3, "RB" + CanSub, 12, 1, 1, "", "")
                End If
            End With
            Dim pos As Integer = fInLineup(sPlayer(i))
            If pos > 0 Then
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Library_Baseball.fGetFieldPosShort(pos, True), LColor, RowCount, 2, "RB" + CanSub, 12, 1, 1, "", "")
            End If
            ' Position ii (2 to 9) goes in column 2 + ii. Positions 2 and 7 to 9 show
            ' Def-Arm-Error, with the arm from fGetArmString, and the rest show Def-Error. The
            ' cell is blank without a positive Def. The target position's column gets style "CB"
            ' instead of "C".
            For ii = 2 To 9
                FullName = ""
                With glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).ID)
                    If .Fielding(ii).Def > 0 Then
                        Select Case ii
                            Case 2, 7 To 9
                                FullName = Format(.Fielding(ii).Def, "") & "-" & Format(Library_Baseball.fGetArmString(.Fielding(ii).Arm), "") & "-" & Format(.Fielding(ii).FError, "")
                            Case Else
                                FullName = Format(.Fielding(ii).Def, "") & "-" & Format(.Fielding(ii).FError, "")
                        End Select
                    End If
                End With
                If ii = glGame(glData.RTSGame).QuickSubType - 6 Then
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 2 + ii, "CB" + CanSub, 12, 1, 1, "", "")
                Else
                    Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 2 + ii, "C" + CanSub, 12, 1, 1, "", "")
                End If
            Next
            Bat = Nothing
        Next
        ' The footer follows ShowBullpen, but quick mode's Sub button carries the tag "SubF".
        If glSub.Full Then
            If glSub.Bat Then
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Close", "SubClose", 3, 0, 4, True, False, False, False, 1, False, 0, 1, False, False, False))
            Else
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Undo", "SubNewUndo", 3, 0, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Confirm", "SubNewOK", 3, 0, 0, fSubNewOK(), False, False, False, 1, False, 0, 1, False, False, False))
                glSeasonW.stk_sub_footer.Children.Add(AddButton("Cancel", "SubNewCancel", 3, 0, 4, True, False, False, False, 1, False, 0, 1, False, False, False))
            End If
        Else
            glSeasonW.stk_sub_footer.Children.Add(AddButton("Sub", "SubF", 3, 0, 3, Not glGame(glData.RTSGame).QuickSubID <= 0, False, False, False, 1, False, 0, 1, False, False, False))
            glSeasonW.stk_sub_footer.Children.Add(AddButton("Close", "SubClose", 3, 0, 4, True, False, False, False, 1, False, 0, 1, False, False, False))
        End If

        ' The border is centred on a width of 16.4 units, so iW 40 gives 656.
        iW = (iW * 16.4)


        ' Unlike the other lists, this border is sized and centred in full mode too.
        With glSeasonW.bdr_fieldborder
            .Height = glSeasonW.cnvField.ActualHeight * 0.8
            .SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight * 0.1)
            .SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth / 2 - iW / 2)
            Panel.SetZIndex(glSeasonW.bdr_fieldborder, 999)
            .Visibility = Windows.Visibility.Visible
        End With
    End Sub

    ''' <summary>
    ''' Lists pinch runners from the batting team (Bat), whatever glSub.Bat says, and every row gets
    ''' the subPRSel handler.
    ''' </summary>
    Sub ShowSubPR()

        SetSubBorder()

        Dim esudex As Integer = glGame(glData.RTSGame).Bat
        'get pinch runners
        Dim pCt As Integer = 0
        Dim sPlayer() As Integer = New Integer(0) {}
        Dim sFN() As Integer = New Integer(0) {}
        ' Only players not in the game are offered, and pure pitchers need ShowPitchers. Pure
        ' pitchers get sFN -100, which travels with them through the sort.
        For i As Integer = 1 To glGame(glData.RTSGame).glTeam(esudex).BatRoster.Count - 1
            If Not glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).InGame Then
                Dim BP As Boolean = (Library_Baseball.fIsPitcher(glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).ID, False, False) And Not Library_Baseball.fIsBoth(glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).ID))
                If Not BP Or glSub.ShowPitchers Then
                    pCt += 1
                    ReDim Preserve sPlayer(pCt)
                    sPlayer(pCt) = i
                    ReDim Preserve sFN(pCt)
                    If Library_Baseball.fIsPitcher(glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).ID, False, False) And Not Library_Baseball.fIsBoth(glGame(glData.RTSGame).glTeam(esudex).BatRoster(i).ID) Then
                        sFN(pCt) = -100
                    End If
                End If
            End If
        Next
        'create player roster
        Dim Stats As String() = Split("Name*Bats*Spd**AB*AB*BA*OBP*SLG*HR*SB**POS", "*")
        ' These columns match the pinch-hitter layout, whose widths add up to 15.4 units.
        Dim iW As Integer = glSeasonW.ActualWidth / 36.0
        Dim iH As Integer = glSeasonW.ActualHeight / 40.0

        For i As Integer = 0 To 12 Step 1
            Dim Col As New Windows.Controls.ColumnDefinition
            With Col
                If i = 0 Or i = 12 Then
                    .Width = New System.Windows.GridLength(iW * 3)
                ElseIf i = 3 Or i = 11 Then
                    .Width = New System.Windows.GridLength(iW * 0.2)
                Else
                    .Width = New System.Windows.GridLength(iW)
                End If
            End With
            glSeasonW.g_sub_header.ColumnDefinitions.Add(Col)
        Next
        For i As Integer = 0 To 12 Step 1
            Dim Col As New Windows.Controls.ColumnDefinition
            With Col
                If i = 0 Or i = 12 Then
                    .Width = New System.Windows.GridLength(iW * 3)
                ElseIf i = 3 Or i = 11 Then
                    .Width = New System.Windows.GridLength(iW * 0.2)
                Else
                    .Width = New System.Windows.GridLength(iW)
                End If
            End With
            glSeasonW.g_sub_body.ColumnDefinitions.Add(Col)
        Next

        Dim RowCount As Integer = 0

        AddGridRow(glSeasonW.g_sub_header, iH)

        Display_Team.AddGridTB(glSeasonW.g_sub_header, Trim(glTeamsDB(glGA(glData.RTSGame).Team(esudex).id).Name) _
            & " Pinch Runners ", Brushes.Black, RowCount, 0, "CB", 12, 1, 13, "", "")
        glSeasonW.g_sub_header.Children.Add(AddButton("+ Pitchers", "1", 89, 0, 0, True, glSub.ShowPitchers, False, False, 1, False, 0, 1, False, False, False))

        AddGridRow(glSeasonW.g_sub_header, iH)
        RowCount += 1
        Dim FullName As String
        ' The second title names the base from fGetTH(QuickSubType - 2) and the current runner's
        ' Speed from fGetRunner with the same argument, so QuickSubType 4 passes 2 to both.
        Display_Team.AddGridTB(glSeasonW.g_sub_header, "Running for " & fGetTH(glGame(glData.RTSGame).QuickSubType - 2) & " Base, Speed=" & Format(Library_Baseball.fGetRunner(glGame(glData.RTSGame).QuickSubType - 2).Speed, ""), Brushes.Black, RowCount, 0, "CB", 12, 1, 13, "", "")


        AddGridRow(glSeasonW.g_sub_header, iH)
        glSeasonW.g_fieldsub.RowDefinitions(0).Height = New Windows.GridLength(0)
        glSeasonW.g_fieldsub.RowDefinitions(1).Height = New System.Windows.GridLength(iH * 4)
        glSeasonW.g_fieldsub.RowDefinitions(3).Height = New Windows.GridLength(iH)

        RowCount += 1
        For i = 0 To glSeasonW.g_sub_header.ColumnDefinitions.Count
            Select Case i
                Case 5 To 10
                    Display_Team.AddGridTB(glSeasonW.g_sub_header, "Act", Brushes.Black, RowCount, i, "RB", 12, 1, 1, "", "")
                Case 4
                    Display_Team.AddGridTB(glSeasonW.g_sub_header, "Rep", Brushes.Black, RowCount, i, "RB", 12, 1, 1, "", "")
            End Select
        Next

        AddGridRow(glSeasonW.g_sub_header, iH)
        RowCount += 1

        For i = 0 To glSeasonW.g_sub_header.ColumnDefinitions.Count - 1
            If i = 0 Or i = 12 Then
                Display_Team.AddGridTB(glSeasonW.g_sub_header, Stats(i), Brushes.Black, RowCount, i, "LB", 12, 1, 1, "", "")
            Else
                Display_Team.AddGridTB(glSeasonW.g_sub_header, Stats(i), Brushes.Black, RowCount, i, "RB", 12, 1, 1, "", "")
            End If
        Next
        ' Bubble sort by Speed, high to low. sFN is swapped in step but is not part of the key.
        Dim r As Boolean = False
        Do
            r = True
            For i = 1 To pCt - 1
                If glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).Speed < glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i + 1)).Speed Then
                    Dim swap As Integer = sPlayer(i)
                    sPlayer(i) = sPlayer(i + 1)
                    sPlayer(i + 1) = swap
                    swap = sFN(i)
                    sFN(i) = sFN(i + 1)
                    sFN(i + 1) = swap
                    r = False
                End If
            Next
        Loop Until r
        RowCount = -1
        Dim ct As Integer = pCt
        For i As Integer = 1 To ct
            'List a player for substitution on the bench
            AddGridRow(glSeasonW.g_sub_body, iH)
            RowCount += 1
            Dim Bat As c_BattersG = glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i))
            Dim LColor As Brush = Brushes.Black
            FullName = ""
            Dim pBdr As New Border
            pBdr.Background = Brushes.Transparent
            pBdr.Opacity = 0.1
            Dim CanSub As String = ""
            Try
                ' The tooltip depends only on the ToolTips option, whereas the other lists also
                ' need glSub.Bat to be off.
                If glUserOptions.ToolTips Then
                    pBdr.ToolTip = GetToolTip("Left-Click", "Select player for substitution.", "", "")
                End If
            Catch ex As Exception

            End Try
            If i Mod 2 = 1 Then pBdr.Background = Brushes.Black
            If glGame(glData.RTSGame).QuickSubID = sPlayer(i) Then CanSub = "B"
            pBdr.BorderBrush = Brushes.Transparent
            pBdr.Tag = Format(sPlayer(i), "")
            Panel.SetZIndex(pBdr, 2)

            AddHandler pBdr.MouseDown, AddressOf subPRSel

            pBdr.VerticalAlignment = VerticalAlignment.Stretch
            pBdr.HorizontalAlignment = HorizontalAlignment.Stretch
            Windows.Controls.Grid.SetRow(pBdr, RowCount)
            Windows.Controls.Grid.SetColumnSpan(pBdr, glSeasonW.g_sub_body.ColumnDefinitions.Count)
            glSeasonW.g_sub_body.Children.Add(pBdr)
            FullName = glUIDDB(Bat.UID).fName
            If Library_Baseball.fIsPitcher(Bat.ID, False, False) Then FullName += " (p)"
            Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 0, "L" + CanSub, 12, 1, 1, "", "")
            FullName = "L"
            If Bat.Bats = 1 Then
                FullName = "R"
            ElseIf Bat.Bats = 3 Then
                FullName = "B"
            End If
            Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 1, "R" + CanSub, 12, 1, 1, "", "")
            ' Columns 1 to 12 are filled exactly as in the pinch-hitter list: bats, speed with
            ' steal, jump, the team-specific figure, season figures and the position digits.
            FullName = Format(Bat.Speed, "") + Bat.Steal
            Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 2, "R" + CanSub, 12, 1, 1, "", "")
            Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(Bat.Jump, ""), LColor, RowCount, 3, "LP" + CanSub, 12, 1, 1, "", "")

            Dim arrow As Integer = 0
            For ii = 0 To 5
                If glUIDDB(Bat.UID).TeamBT(ii) = glGA(glData.RTSGame).Team(esudex).id Then
                    arrow = glUIDDB(Bat.UID).TeamBS(ii)
                    Exit For
                End If
            Next
            If arrow > 0 Then
                Dim IB As Integer = glPTStatsB(arrow).Data(4, 0, 0)
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(IB, ""), Brushes.Black, RowCount, 4, "R" + CanSub, 12, 1, 1, "", "")
            End If

            With glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).ID).Stats
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(2), ""), LColor, RowCount, 5, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(19), "#.000"), LColor, RowCount, 6, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(20), "#.000"), LColor, RowCount, 7, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(21), "#.000"), LColor, RowCount, 8, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(7), ""), LColor, RowCount, 9, "R" + CanSub, 12, 1, 1, "", "")
                Display_Team.AddGridTB(glSeasonW.g_sub_body, Format(.Real_T(9), ""), LColor, RowCount, 10, "R" + CanSub, 12, 1, 1, "", "")
            End With
            FullName = ""
            Dim b As c_BattersDB = Nothing
            For ii As Integer = 1 To 9
                b = glBattersDB(glGame(glData.RTSGame).glTeam(esudex).BatRoster(sPlayer(i)).ID)
                If b.Fielding(ii).Def > 0 Then FullName += Format(ii, "")
                b = Nothing
            Next
            Display_Team.AddGridTB(glSeasonW.g_sub_body, FullName, LColor, RowCount, 12, "L" + CanSub, 12, 1, 1, "", "")

            Bat = Nothing
        Next

        AddGridRow(glSeasonW.g_sub_body, iH)
        RowCount += 1

        Dim gGrid As New Windows.Controls.Grid

        For ii = 0 To 7
            gGrid.ColumnDefinitions.Add(New Windows.Controls.ColumnDefinition())
        Next
        Windows.Controls.Grid.SetRow(gGrid, RowCount)
        Windows.Controls.Grid.SetColumnSpan(gGrid, glSeasonW.g_sub_body.ColumnDefinitions.Count)
        glSeasonW.g_sub_body.Children.Add(gGrid)

        ' This is 15.4 units, the summed column widths, used for quick-mode centring: with iW 40
        ' the width is 616.
        iW = (iW * 15.4)

        ' Full mode always offers Undo, Confirm (enabled by fSubNewOK) and Cancel, with no
        ' Close-only branch for the batting side. Quick mode offers PR, enabled once QuickSubID is
        ' positive, and Close.
        If glSub.Full Then
            glSeasonW.stk_sub_footer.Children.Add(AddButton("Undo", "SubNewUndo", 3, 0, 0, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
            glSeasonW.stk_sub_footer.Children.Add(AddButton("Confirm", "SubNewOK", 3, 0, 0, fSubNewOK(), False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
            glSeasonW.stk_sub_footer.Children.Add(AddButton("Cancel", "SubNewCancel", 3, 0, 4, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
        Else
            glSeasonW.stk_sub_footer.Children.Add(AddButton("PR", "SubP", 3, 0, 3, Not glGame(glData.RTSGame).QuickSubID <= 0, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
            glSeasonW.stk_sub_footer.Children.Add(AddButton("Close", "SubClose", 3, 0, 4, True, False, False, False, 1, False, GetFontWidth(12, "CCCCCCCC"), 1, False, False, False))
        End If
        If Not glSub.Full Then
            With glSeasonW.bdr_fieldborder
                .Height = glSeasonW.cnvField.ActualHeight * 0.8
                .SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight * 0.1)
                .SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth / 2 - iW / 2)
                Panel.SetZIndex(glSeasonW.bdr_fieldborder, 999)
                .Visibility = Windows.Visibility.Visible
            End With
        End If
    End Sub

End Module
