' Picks the player that the computer-controlled team on the clock takes in a draft, and can show
' that choice in a popup. AIDraftPick runs three tiers in order: Find1stRoundPick, then AIFillNew,
' then AIFillBodiesNew. Each later tier runs only while glDraft.LastPicked is still 0; afterwards
' the result is shown and either passed to Draft_Select or counted as a skip. Every routine works
' on team glDraft.Order(glDraft.Pick), treats a player whose Team is 0 as available, and reports
' its choice as a list index in glDraft.LastPicked plus a role code in glDraft.DraftRole, some
' also in the team's AIType. Role codes are 2–9 for fielding positions, 10 for DH, 11 to 15 for
' starter, long, middle, setup and closer, 20 for pinch hitter, and 100 plus a position for bench
' picks; ShowAIDecision and the Skip flag read AIType.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.IO
Imports System.Windows.Input

Module Draft_AI
    ''' <summary>
    ''' Kept at module level so that CloseAI can close the popup that ShowAIDecision opens;
    ''' ShowAIDecision replaces it with a fresh window each time it displays a pick.
    ''' </summary>
    Dim msg As New w_message
    ''' <summary>
    ''' Looks for a highly ranked regular, treating a lower PoolRank as better: either a batter who
    ''' fills a lineup position the team is short at, or a pitcher who fills a thin staff role. When
    ''' a whole pass finds nobody it loosens the thresholds the team still falls short of and
    ''' repeats. It ends with LastPicked untouched once no threshold applies any more.
    ''' </summary>
    Public Sub Find1stRoundPick()
        Dim i As Integer
        Dim lBest As Integer
        Dim fBestPV As Single
        Dim iBestABs As Integer
        Dim iBestStarts As Integer
        Dim bFoundStartCap As Boolean
        Dim iChance As Integer
        Dim ab As Integer
        Dim pl As Integer
        Dim iMinOffStarts As Integer
        Dim iMinPitchStarts As Integer
        Dim OK As Boolean

        i = 0
        lBest = 0
        ' PoolRank is minimized, so 10000 stands for "nothing found yet". Batter and pitcher scans
        ' in the same pass share this bound.
        fBestPV = 10000
        iBestABs = 0
        iBestStarts = 0
        bFoundStartCap = False
        ' Starting thresholds. At AI_Games = 160 a batter's main position must bring 100 starts, a
        ' catcher's 80 (pl), and a pitcher counts as a starter with 20 starts. All three shrink at
        ' the end of each empty pass.
        iMinOffStarts = CInt(glDraft.AI_Games * 5 / 8)
        pl = CInt(glDraft.AI_Games / 2)
        iMinPitchStarts = 20
        OK = True

        ' Each pass scans, commits the pick if it found one, or relaxes the thresholds and
        ' repeats.
        Do
            ' When fRand(100) is below 35, pitchers are scanned first. bFoundStartCap is never
            ' reset in the loop, so once set it holds for every later pass.
            iChance = fRand(100)

            If iChance < 35 Then bFoundStartCap = True

            'find a batter, not on the bench first
            If bFoundStartCap = False Then
                ' Batter scan. For each available batter ranked at least as well as the best so
                ' far, it measures the starts he could add. For each of positions 2–9, his
                ' RealF_S(11, j) is capped by the starts the team still lacks there and added to
                ' iTotalStarts, while the uncapped value goes to iTotalPABs. The position with the
                ' most starts becomes iPos, and the first position wins a tie.
                For i = 1 To glBattersDB.Count - 1
                    With glBattersDB(i)
                        If .Team = 0 Then
                            If .PoolRank <= fBestPV Then
                                Dim maxStarts As Integer
                                Dim iPos As Integer
                                Dim iTotalStarts As Integer
                                Dim iTotalPABs As Integer
                                Dim iTempStarts As Integer
                                Dim iABs As Integer
                                Dim iMinABs As Integer
                                Dim j As Integer

                                maxStarts = 0
                                iPos = 0
                                iTotalStarts = 0
                                iTotalPABs = 0

                                For j = 2 To 9
                                    ' Starts the team can still absorb at position j. Example: at
                                    ' 160 games with 150 already covered this is 10, so a
                                    ' 120-start player adds only 10 to iTotalStarts.
                                    iTempStarts = glDraft.AI_Games - glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(j, 1)

                                    iABs = CInt(.Stats.RealF_S(11, j))
                                    If iABs > iTempStarts Then iABs = iTempStarts
                                    iTotalStarts += iABs

                                    iTotalPABs = CInt(iTotalPABs + .Stats.RealF_S(11, j))

                                    If .Stats.RealF_S(11, j) > maxStarts Then
                                        maxStarts = CInt(.Stats.RealF_S(11, j))
                                        iPos = j
                                    End If
                                Next

                                ' For DH teams, DH lineup games count toward iTotalPABs. If DH is
                                ' the player's biggest role it becomes iPos, and its games are
                                ' added to iTotalStarts without a cap.
                                If isDHTeam() = True Then
                                    iTotalPABs = iTotalPABs + .Stats.LineupG(10, 0)
                                    If .Stats.LineupG(10, 0) > maxStarts Then
                                        maxStarts = .Stats.LineupG(10, 0)
                                        iPos = 10
                                        iTotalStarts = iTotalStarts + .Stats.LineupG(10, 0)
                                    End If
                                End If

                                ' iABs is reused here to hold the team's current starts at the
                                ' player's main position, for the ratio check below.
                                iABs = glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(iPos, 1)
                                iMinABs = iMinOffStarts

                                ' Catchers use the lower threshold pl, half the games, instead of
                                ' five-eighths.
                                If iPos = 2 Then
                                    iMinABs = pl
                                End If

                                '***************************************
                                '**** Look at AB requirement
                                '***************************************

                                If glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(iPos, 1) < iMinABs Then
                                    'check for available starter
                                    If iTotalPABs >= iMinABs And ((maxStarts + iABs) / glDraft.AI_Games) <= (glDraft.StartsRatio + 0.1) Then


                                        ' A player reaches this point only when the team is short
                                        ' at iPos, his total starts reach the threshold, and his
                                        ' main-position starts plus the team's stay within
                                        ' StartsRatio + 0.1 of the games. Example: at 160 games
                                        ' with StartsRatio 1.0, a team with 40 at SS and a player
                                        ' with 120 there gives 160/160 = 1.0, which passes. A tie
                                        ' on PoolRank goes to the player who adds more usable
                                        ' starts.
                                        If .PoolRank < fBestPV Or (.PoolRank = fBestPV And iTotalStarts > iBestStarts) Then
                                            fBestPV = .PoolRank
                                            lBest = i
                                            iBestStarts = iTotalStarts
                                            ' AIType and DraftRole both record the main position,
                                            ' which later labels the pick in the popup.
                                            glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = iPos
                                            glDraft.DraftRole = iPos
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End With
                Next
            End If

            ' Pitcher scan. It runs when the draw chose pitchers or no batter qualified. A pitcher
            ' must beat fBestPV strictly, so he replaces a batter found in this pass only with a
            ' better PoolRank.
            If bFoundStartCap = True Or lBest = 0 Then
                For i = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(i)
                        If .Team = 0 Then
                            Dim bOK As Boolean
                            bOK = True
                            Dim iPos As Integer
                            iPos = 0

                            ' bOK starts True and each role check below can veto; iPos names the
                            ' pitching role the pick would fill.
                            If .PoolRank < fBestPV Then

                                '******************************
                                '**** Check starter
                                '******************************

                                If .Stats.Real_S(4) >= iMinPitchStarts Then
                                    ' A pitcher with at least iMinPitchStarts starts is judged as
                                    ' a starter. He is refused once the team has three quarters of
                                    ' the games' starts, e.g. 120 of 160.
                                    If glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(1, 1) >= glDraft.AI_Games * 0.75 Then
                                        bOK = False 'even though better PV, we have enough starters
                                    Else
                                        iPos = 11
                                    End If
                                Else

                                    '*****************************
                                    '**** Check closer
                                    '*****************************

                                    If .Closer = True Then
                                        ' Closers need at least 40 relief innings from GetRelIP.
                                        ' They are refused when the team's closer total already
                                        ' exceeds 30% of the games, which is 48 at 160.
                                        If glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(5, 1) > glDraft.AI_Games * 0.3 Or GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8)) < 40 Then
                                            bOK = False
                                        Else
                                            iPos = 15
                                        End If

                                        '*****************************
                                        '**** Check setup
                                        '*****************************

                                    Else
                                        ' Every other pitcher is judged as a setup man, with the
                                        ' same 40-inning floor and a cap of 75% of the games on
                                        ' the team's setup total.
                                        If glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(4, 1) > glDraft.AI_Games * 0.75 Or GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8)) < 40 Then
                                            bOK = False
                                        Else
                                            iPos = 14
                                        End If
                                    End If
                                End If

                                ' Starters come first. While the team has under 75% of its starts
                                ' and fewer than 4 starters (PitchPos(1,0)), any non-starter is
                                ' refused even if he passed his own role check.
                                If glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(1, 1) < glDraft.AI_Games * 0.75 And
                                        glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(1, 0) < 4 And iPos <> 11 Then
                                    bOK = False
                                End If

                                ' Only AIType is set here; DraftRole is copied from it after the
                                ' scans.
                                If bOK = True Then
                                    fBestPV = .PoolRank
                                    lBest = i
                                    glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = iPos
                                End If
                            End If
                        End If
                    End With
                Next

                ' Fallback batter scan. It runs only when pitchers were scanned first and none
                ' fit. It differs from the first scan in two ways: the main-position starts alone
                ' (maxStarts) must reach the threshold, and DH games are not added to any total.
                If lBest = 0 And bFoundStartCap = True Then
                    ' Same per-position capping and main-position choice as the first batter scan.
                    For i = 1 To glBattersDB.Count - 1
                        With glBattersDB(i)
                            If .Team = 0 Then
                                If .PoolRank <= fBestPV Then
                                    Dim maxStarts As Integer
                                    Dim iPos As Integer
                                    Dim iTotalStarts As Integer
                                    Dim iTotalPABs As Integer
                                    Dim iTempStarts As Integer
                                    Dim iABs As Integer
                                    Dim iMinABs As Integer
                                    Dim j As Integer

                                    maxStarts = 0
                                    iPos = 0
                                    iTotalStarts = 0
                                    iTotalPABs = 0

                                    For j = 2 To 9
                                        iTempStarts = glDraft.AI_Games - glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(j, 1)

                                        iABs = CInt(.Stats.RealF_S(11, j))
                                        If iABs > iTempStarts Then iABs = iTempStarts
                                        iTotalStarts += iABs

                                        If .Stats.RealF_S(11, j) > maxStarts Then
                                            maxStarts = CInt(.Stats.RealF_S(11, j))
                                            iPos = j
                                        End If
                                    Next

                                    If isDHTeam() = True Then
                                        If .Stats.LineupG(10, 0) > maxStarts Then
                                            maxStarts = .Stats.LineupG(10, 0)
                                            iPos = 10
                                            iTotalStarts = iTotalStarts + .Stats.LineupG(10, 0)
                                        End If
                                    End If

                                    iABs = glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(iPos, 1)
                                    iMinABs = iMinOffStarts

                                    If iPos = 2 Then
                                        iMinABs = pl
                                    End If

                                    '***************************************
                                    '**** Look at AB requirement
                                    '***************************************

                                    If glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(iPos, 1) < iMinABs Then
                                        'check for available starter
                                        If maxStarts >= iMinABs And ((maxStarts + iABs) / glDraft.AI_Games) <= (glDraft.StartsRatio + 0.1) Then

                                            If .PoolRank < fBestPV Or (.PoolRank = fBestPV And iTotalStarts > iBestStarts) Then
                                                fBestPV = .PoolRank
                                                lBest = i
                                                iBestStarts = iTotalStarts
                                                glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = iPos
                                                glDraft.DraftRole = iPos
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Next
                End If
            End If

            ' Commits the pick. DraftRole is taken from AIType because the pitcher scan set only
            ' AIType.
            If lBest > 0 Then
                glDraft.LastPicked = lBest
                glDraft.DraftRole = glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType
            End If

            OK = True

            ' Nothing qualified, so each threshold the team still falls short of is loosened
            ' before the next pass. iMinOffStarts drops by 10 for every short position within one
            ' pass, so three short positions take it from 100 to 70. When no threshold applies, OK
            ' stays True and the loop ends without a pick, leaving the choice to the later tiers.
            If lBest = 0 Then
                If glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(2, 1) < pl Then
                    pl -= 10
                    OK = False
                End If

                For ab = 2 To 9
                    If glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(ab, 1) < iMinOffStarts Then
                        iMinOffStarts -= 10
                        OK = False
                    End If
                Next

                ' The starter floor drops by 2 per pass while the team lacks 75% of its starts,
                ' and stops once it reaches 0.
                If glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(1, 1) < glDraft.AI_Games * 0.75 And iMinPitchStarts > 0 Then
                    iMinPitchStarts -= 2
                    OK = False
                End If
            End If

        Loop Until OK = True
    End Sub
    ''' <summary>
    ''' Entry point for one computer pick. Clearing LastPicked first is required, because each tier
    ''' runs only while it is still 0. The popup is shown before the pick is applied.
    ''' </summary>
    Public Sub AIDraftPick()
        glDraft.LastPicked = 0
        Dim Skip As Integer
        Skip = 0

        Find1stRoundPick()

        If glDraft.LastPicked = 0 Then
            AIFillNew()
        End If

        If glDraft.LastPicked = 0 Then
            AIFillBodiesNew()
        End If

        ShowAIDecision()


        Skip = 0

        ' Skip is 1 for AIType 11 to 99 except 20, which covers the pitcher roles 11–15. Batter
        ' codes 2–10, pinch hitter 20 and codes above 100 pass 0.
        If glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType > 10 And glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType < 100 And
                glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType <> 20 Then Skip = 1

        ' When no player was found, the turn is counted in glDraft.Skipped and the draft moves on
        ' without a selection.
        If glDraft.LastPicked = 0 Then
            glDraft.Skipped += 1
            MoveDraftOn()
        Else
            Draft_Select(Skip)
        End If

    End Sub
    ''' <summary>
    ''' Builds a bordered popup in the team's colours showing round and pick, team logo, team name,
    ''' player photo, player name and role label. It does nothing unless DisplayAI is on and neither
    ''' Auto nor AutoFinish is set. AIType 11–19 makes it read from the pitcher list and anything
    ''' else from the batter list, so AIType must match the list LastPicked indexes.
    ''' </summary>
    Public Sub ShowAIDecision()
        Dim iTeam As Integer
        Dim iColor As Integer

        iColor = 3

        iTeam = glDraft.Order(glDraft.Pick)

        If glDraft.DisplayAI = True And glDraft.Auto = False And glDraft.AutoFinish = False Then
            'show the ai selection. has team name/logo, round/pick, pic/name, color background
            Mouse.OverrideCursor = Nothing

            msg = New w_message
            Dim w As w_message = msg

            w.Owner = glSeasonW
            w.SizeToContent = SizeToContent.WidthAndHeight
            w.WindowStartupLocation = WindowStartupLocation.CenterOwner

            Dim grd As New Grid
            grd.Margin = New Thickness(GetThickness(4))

            w.bdr_message.Child = grd
            w.bdr_message.BorderThickness = New Thickness(5)
            ' GetTeamColor index 3 colours the border, 2 the popup background and 1 every text
            ' cell.
            w.bdr_message.BorderBrush = New SolidColorBrush(GetTeamColor(iTeam, 3))
            w.bdr_message.CornerRadius = New CornerRadius(GetThickness(6))
            w.bdr_message.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))

            w.Background = Brushes.Transparent

            SetGrid(grd, 5, 3, 0, "181")

            'add team name and round/pick
            Dim brBack As Brush = New SolidColorBrush(GetTeamColor(iTeam, 1))

            ' The middle column is one fifth of the season window's width. The logo sits in column
            ' 0 and the photo in column 2, each spanning rows 0–3 and at most a tenth of the
            ' window's height.
            grd.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth / 5)

            ' Row 0 of the middle column holds the round and pick numbers.
            AddGridTB(grd, "Round " & Format(glDraft.Round) & ", Pick " & Format(glDraft.Pick), brBack, 0, 1, "C", 12, 1, 1, "", "")

            Dim where As String
            where = fGetTeamLogo(iTeam, "")
            ' A logo that fails to load only brings up a message box with its path, built from
            ' glUserPath plus pictures\logos\, and the popup is still built without it.
            If where <> "" Then
                Try
                    Dim src As New BitmapImage(New Uri(glUserPath & "pictures\logos\" & where))
                    Dim logo As New Image

                    With logo
                        .Source = src
                        .HorizontalAlignment = HorizontalAlignment.Center
                        .VerticalAlignment = VerticalAlignment.Stretch
                        .Margin = New Thickness(1)
                        .MaxHeight = glSeasonW.ActualHeight / 40 * 4

                        Grid.SetRow(logo, 0)
                        Grid.SetRowSpan(logo, 4)

                        grd.Children.Add(logo)

                    End With
                Catch
                    MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & where)
                End Try

            End If

            Dim pic As String
            pic = ""

            ' Same pitcher-or-batter test as for the name below: AIType 11 to 19 takes a pitcher
            ' photo.
            If glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType > 10 And glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType <= 19 Then
                pic = fGetPPic_P(glDraft.LastPicked, iTeam)
            Else
                pic = fGetPPic_B(glDraft.LastPicked, iTeam)
            End If

            ' A failed photo load is reported the same way and the photo is left out.
            If pic <> "" Then
                Try
                    Dim photo As New Image
                    Dim bm As New BitmapImage(New Uri(pic))
                    With photo
                        .Source = bm
                        .HorizontalAlignment = HorizontalAlignment.Left
                        .VerticalAlignment = VerticalAlignment.Stretch
                        .Margin = New Thickness(1)

                        Grid.SetColumn(photo, 2)
                        Grid.SetRowSpan(photo, 4)
                        .MaxHeight = glSeasonW.ActualHeight / 40 * 4
                        grd.Children.Add(photo)
                    End With
                Catch
                    MsgBox("Picture file error: " & pic)
                End Try
            End If

            AddGridTB(grd, glTeamsDB(iTeam).Name, brBack, 1, 1, "CB", 12, 1, 1, "", "")

            ' With no pick the popup says "Skip this Round" and shows no name or role rows.
            If glDraft.LastPicked = 0 Then
                AddGridTB(grd, "Skip this Round", brBack, 2, 1, "C", 12, 1, 1, "", "")
            Else
                AddGridTB(grd, "Select", brBack, 2, 1, "C", 12, 1, 1, "", "")

                Dim id As String
                id = ""

                If glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType > 10 And glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType <= 19 Then
                    id = glPitchersDB(glDraft.LastPicked).cName & " " & glPitchersDB(glDraft.LastPicked).sName
                Else
                    id = glBattersDB(glDraft.LastPicked).cName & " " & glBattersDB(glDraft.LastPicked).sName
                End If

                AddGridTB(grd, id, brBack, 3, 1, "CB", 12, 1, 1, "", "")

                ' The role label comes from AIType. Codes 2–10 and 102–110 are passed to
                ' fGetFPosLong, while the pitcher roles and pinch hitter get fixed text.
                Select Case glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType
                    Case 2 To 10
                        id = UCase(fGetFPosLong(glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType))
                    Case 11
                        id = "STARTING PITCHER"
                    Case 12
                        id = "LONG RELIEVER"
                    Case 13
                        id = "MIDDLE RELIEVER"
                    Case 14
                        id = "SETUP MAN"
                    Case 15
                        id = "CLOSER"
                    Case 20
                        id = "PINCH HITTER"
                    Case 102 To 110
                        id = UCase(fGetFPosLong(glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType))
                End Select

                AddGridTB(grd, id, brBack, 4, 1, "CB", 12, 1, 1, "", "")
            End If

            ' With ClickAI the popup is modal until a mouse click reaches CloseAI. Otherwise it
            ' stays up for DelayAI through DelayNew and then closes itself.
            If glDraft.ClickAI = True Then
                AddHandler msg.MouseDown, AddressOf CloseAI
                msg.ShowDialog()
            Else
                msg.Show()
                DelayNew(glDraft.DelayAI)
                msg.Close()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Mouse-down handler for the modal popup. It marks the event handled and closes the shared msg
    ''' window, which ends ShowDialog.
    ''' </summary>
    Public Sub CloseAI(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        msg.Close()
    End Sub
    ''' <summary>
    ''' Last tier, which fills depth rather than regulars. Its steps run in order — setup/closer
    ''' count, starter count, innings per game, pinch-hit appearances, then bench fielders — and
    ''' each step runs only while LastPicked is still 0.
    ''' </summary>
    Public Sub AIFillBodiesNew()
        '**** Start with setup. if less than 7, fill it up to at least 7, set flag for middle relief
        '*** if starters less than 6, fill with at least 6,  
        '*** if position requirement (for closer) not met, fill with closers
        '*** look at how many open spots and slots

        Dim OpenSlots As Integer
        Dim fDiff As Single
        Dim Diff As Integer
        Dim fOpen As Single
        Dim relIP As Integer
        Dim c As Single
        Dim Needs As Single
        Dim x As Integer

        '*** get number of setup spots filled
        OpenSlots = glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(4, 0) + glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(5, 0)

        'min 7 setup
        If OpenSlots < 7 Then
            ' OpenSlots counts setup plus closer pitchers (PitchPos(4,0) + PitchPos(5,0)); under 7
            ' asks for a setup pick. This step needs no LastPicked test because nothing has been
            ' chosen yet.
            FillSetupBodies()
        End If

        'min 6 starters
        Diff = glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(1, 0)
        ' A starter count PitchPos(1,0) below 6 calls the FillStarterBodies overload with no
        ' argument, which picks on PV alone.
        If Diff < 6 And glDraft.LastPicked = 0 Then
            FillStarterBodies()
        End If

        If glDraft.LastPicked = 0 Then
            '*** next look for holes in relief wrt guys on hand
            Dim fTotB(2) As Single
            Dim fTemp As Single
            Dim id As Single
            Dim FillMidRelief As Boolean
            Dim i As Integer
            Dim iTemp As Integer

            ' Adds up the team staff's innings. Real_S(8)/3 minus relief innings goes to fTotB(0)
            ' as starting innings. Relief innings go to fTotB(1) for roles 2–3 and fTotB(2) for
            ' roles 4–5.
            For i = 1 To glPitchersDB.Count - 1
                With glPitchersDB(i)
                    If .Team = glDraft.Order(glDraft.Pick) Then
                        ' Relief innings come from GetRelIP. They are zeroed when Real_S(26) is 0,
                        ' but only after the starting share was already worked out from the
                        ' unzeroed value.
                        relIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                        id = .Stats.Real_S(8) / 3 - relIP
                        If .Stats.Real_S(26) = 0 Then relIP = 0

                        fTotB(0) += id
                        iTemp = fGetPitcherRole(i)
                        Select Case iTemp
                            Case 2, 3
                                fTotB(1) += relIP
                            Case 4, 5
                                fTotB(2) += relIP
                        End Select

                    End If
                End With
            Next

            ' Converts the totals to per-game values; e.g. 800 starting innings over 160 games is
            ' 5.0.
            For i = 0 To 2
                fTotB(i) = fTotB(i) / glDraft.AI_Games
            Next

            ' Under 6 starting innings per game asks for a pitcher with at least the shortfall in
            ' innings: 5.0 per game at 160 games gives (6 − 5) × 160 = 160.
            If fTotB(0) < 6 Then FillStarterBodies(CInt((6 - fTotB(0)) * glDraft.AI_Games))

            ' fTemp is the per-game innings still uncovered out of 9. Middle relief is wanted if
            ' any remain, if starters plus long/middle relievers cover under 6.5, or if fewer than
            ' 3 long/middle relievers are rostered. When fTemp is 0 or negative, the innings
            ' requirement passed on is 0 or below.
            fTemp = 9 - fTotB(0) - fTotB(1) - fTotB(2)

            FillMidRelief = False

            If fTemp > 0 Then FillMidRelief = True
            If (fTotB(0) + fTotB(1)) < 6.5 Then FillMidRelief = True

            Needs = glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(2, 0) + glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(3, 0)
            If Needs < 3 Then FillMidRelief = True

            If glDraft.LastPicked = 0 Then
                If FillMidRelief = True Then FillMiddleBodies(CInt(fTemp * glDraft.AI_Games))
            End If
        End If

        '*** next look for holes in pinch hitters
        If glDraft.LastPicked = 0 Then
            Dim fAIBodies As Single
            Dim i As Integer
            ' Pinch-hit target per game: 8 lineup spots at 4.1 PA each, 32.8, plus 4.25 for DH
            ' teams. It is compared with the team's Real_S(18) total per game.
            fAIBodies = 8 * 4.1

            If isDHTeam Then fAIBodies = fAIBodies + 4.25
            Dim fTot As Single
            fTot = 0

            ' Adds up Real_S(18) over the team's batters. Anyone whose linked CrossPitcher threw
            ' more than 10 innings (Real_S(8)/3) is left out.
            For i = 1 To glBattersDB.Count - 1
                With glBattersDB(i)
                    If .Team = glDraft.Order(glDraft.Pick) Then
                        Dim bOK As Boolean
                        bOK = False
                        If .CrossPitcher > 0 Then
                            If glPitchersDB(.CrossPitcher).Stats.Real_S(8) / 3 > 10 Then bOK = True

                        End If
                        If bOK = False Then
                            fTot = fTot + .Stats.Real_S(18)
                        End If
                    End If
                End With
            Next
            ' The per-game shortfall is scaled to the season: at 160 games, 30.0 against 32.8 asks
            ' for 448.
            fTot = fTot / glDraft.AI_Games
            If fTot < fAIBodies Then
                FillPABodies(CInt((fAIBodies - fTot) * glDraft.AI_Games))
            End If
        End If

        ' Final fallback: a bench fielder for positions that are still thin.
        If glDraft.LastPicked = 0 Then FillPosBodies()

    End Sub
    ''' <summary>
    ''' Finds a utility fielder. A position counts as covered once 3 of the team's batters have a
    ''' Def above 0 there. Among available batters, the one rated at the most uncovered positions
    ''' wins. A tie goes to the higher PV averaged over those positions, weighted by RealF_S(1, j).
    ''' </summary>
    Public Sub FillPosBodies()
        Dim fBest As Single
        Dim lBest As Integer
        Dim i As Integer
        Dim iQty As Integer
        Dim iPosCount(9) As Integer
        Dim bFilled(9) As Boolean
        Dim iTotal As Integer
        Dim j As Integer

        fBest = 0
        lBest = 0
        iQty = 0

        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = glDraft.Order(glDraft.Pick) Then
                    For j = 2 To 9
                        ' Counts rostered batters with any rating at each position; the third one
                        ' marks it covered.
                        If .Fielding(j).Def > 0 Then
                            iPosCount(j) += 1
                            If iPosCount(j) = 3 Then
                                bFilled(j) = True
                                iTotal += 1
                            End If
                        End If
                    Next j
                End If
            End With
        Next

        If iTotal <> 9 Then

            Dim lValue As Single
            Dim lQty As Integer
            Dim fPV As Single

            For i = 1 To glBattersDB.Count - 1
                With glBattersDB(i)
                    lQty = 0
                    fPV = 0
                    lValue = 0
                    If .Team = 0 Then
                        For j = 2 To 9
                            If bFilled(j) = False Then
                                If .Fielding(j).Def > 0 Then
                                    lQty = lQty + 1
                                    ' Example of the weighted average: PV 0.5 with weight 100 and
                                    ' PV 0.3 with weight 50 give (50 + 15) / 150 ≈ 0.433.
                                    fPV = fPV + (.PV(j) * .Stats.RealF_S(1, j))
                                    lValue = lValue + .Stats.RealF_S(1, j)
                                End If
                            End If
                        Next j

                        ' Requiring lValue > 0 keeps the division off zero when every weight at
                        ' those positions is 0.
                        If lQty > 0 And lValue > 0 Then
                            fPV = fPV / lValue
                            If lQty > iQty Then
                                lBest = i
                                iQty = lQty
                                fBest = fPV
                            ElseIf lQty = iQty Then
                                If fPV > fBest Then
                                    lBest = i
                                    iQty = lQty
                                    fBest = fPV
                                End If
                            End If
                        End If
                    End If
                End With
            Next

            ' The role is recorded as 102 whichever positions were covered.
            If lBest > 0 Then
                glDraft.LastPicked = lBest
                glDraft.DraftRole = 102
                glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = 102
            End If
        End If

    End Sub
    ''' <summary>
    ''' Picks the available batter with the highest Real_S(26) among those whose Real_S(18) is at
    ''' least iR. If none qualifies, it retries with half of iR. Only a positive Real_S(26) can win
    ''' either pass, since fBest stays 0 until a pick. Role 20.
    ''' </summary>
    Public Sub FillPABodies(iR As Integer)
        Dim fBest As Single
        Dim lBest As Integer
        Dim i As Integer

        fBest = 0
        lBest = 0

        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = 0 Then
                    If .Stats.Real_S(26) > fBest And .Stats.Real_S(18) >= iR Then
                        fBest = .Stats.Real_S(26)
                        lBest = i
                    End If
                End If
            End With
        Next

        If lBest > 0 Then
            glDraft.LastPicked = lBest
            glDraft.DraftRole = 20
            glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = 20
        Else
            For i = 1 To glBattersDB.Count - 1
                With glBattersDB(i)
                    If .Team = 0 Then
                        ' The looser pass halves the requirement, e.g. 448 becomes 224.
                        If .Stats.Real_S(26) > fBest And .Stats.Real_S(18) >= iR / 2 Then
                            fBest = .Stats.Real_S(26)
                            lBest = i
                        End If
                    End If
                End With
            Next
            If lBest > 0 Then
                glDraft.LastPicked = lBest
                glDraft.DraftRole = 20
                glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = 20
            End If
        End If
    End Sub
    ''' <summary>
    ''' Repeatedly targets the team's least-covered slot and calls the matching Fill routine. It
    ''' stops when one sets LastPicked or when no slot other than DH is left open. bPos marks slots
    ''' that are full or already tried in this call; each pass marks its chosen slot, so a slot
    ''' whose routine found nobody is not tried again.
    ''' </summary>
    Public Sub AIFillNew()
        Dim bMissing As Boolean
        Dim iCounter As Integer
        Dim bPos(15) As Boolean
        Dim fOpen As Single
        Dim iOpen As Integer
        Dim s As Integer
        Dim fPos As Single
        Dim fDHOpen As Single
        Dim bGotCloser As Boolean

        iCounter = 0
        bGotCloser = False

        ' Teams without a DH never consider the DH slot.
        If isDHTeam() = False Then bPos(10) = True

        Do
            iCounter += 1

            ' An open slot has a coverage ratio below 1, and ratios of 1 or more mark the slot
            ' done, so the first open slot always replaces the starting value 2.
            fOpen = 2
            iOpen = 0

            For s = 2 To 9
                If bPos(s) = False Then
                    ' Fielding coverage is team starts over games; e.g. 80 of 160 is 0.5.
                    fPos = glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(s, 1) / glDraft.AI_Games
                    If fPos >= 1 Then bPos(s) = True

                    If fPos < fOpen And bPos(s) = False Then
                        fOpen = fPos
                        iOpen = s
                    End If
                End If
            Next

            If bPos(10) = False Then
                ' DH coverage is measured in plate appearances at 4.1 per game, so 160 games need
                ' 656.
                fDHOpen = glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(10, 1) / (glDraft.AI_Games * 4.1)
                If fDHOpen >= 1 Then bPos(10) = True

                If fDHOpen < fOpen And bPos(10) = False Then
                    fOpen = fDHOpen
                    iOpen = 10
                End If

            End If

            Dim fPosOpen As Single

            ' Pitching slots use bPos 11–15. Long and middle relief (2 and 3) get a fixed 5, which
            ' marks them done on the first pass, so this routine never targets them. Setup shares
            ' a target of 2.5 per game with closers; closers alone have a target of 0.4 per game.
            For s = 1 To 5
                fPosOpen = 0

                If bPos(s + 10) = False Then
                    Select Case s
                        Case 1
                            fPosOpen = glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(s, 1) / glDraft.AI_Games
                            'pitcher
                        Case 2
                            fPosOpen = 5
                        Case 3
                            fPosOpen = 5
                        Case 4
                            fPosOpen = (glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(s, 1) + glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(5, 1)) / (glDraft.AI_Games * 2.5)
                            'setup
                        Case 5
                            fPosOpen = glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(s, 1) / (glDraft.AI_Games * 0.4)
                            'closer
                    End Select

                    If fPosOpen >= 1 Then bPos(s + 10) = True
                    If fPosOpen < fOpen And fPosOpen < 1 Then
                        fOpen = fPosOpen
                        iOpen = s + 10
                    End If
                End If
            Next

            ' Marks the chosen slot as tried. If no open slot was found, iOpen stays 0 and no Fill
            ' routine runs.
            bPos(iOpen) = True

            Select Case iOpen
                Case 2 To 9
                    FillPos(iOpen, False)
                Case 10
                    FillDH()
                Case 11
                    FillStarters()
                Case 12
                    FillMiddleLong()
                Case 13
                    'nothing
                Case 14
                    FillSetup()
                Case 15
                    FillCloser()
            End Select

            ' On success AIType records the slot, with 12 reported as 20.
            If glDraft.LastPicked > 0 Then
                glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = iOpen
                If glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = 12 Then glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = 20
            Else
                ' After a miss, the loop continues only if some slot from 2 to 15 other than DH is
                ' still unmarked.
                bMissing = True

                For s = 2 To 15
                    If s <> 10 Then
                        If bPos(s) = False Then
                            bMissing = False
                            Exit For
                        End If
                    End If
                Next s
            End If

            If bMissing = True And bGotCloser = False Then
                bGotCloser = True
                fDHOpen = glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(3, 1) / (glDraft.AI_Games / 4)
            End If

        Loop Until glDraft.LastPicked > 0 Or bMissing = True

    End Sub
    ''' <summary>
    ''' Looks for a defensive replacement at iPos who is better than the team's regular there. Def
    ''' is turned so that smaller is better: used as is at 3–6 and as 6 − Def at 2, 7, 8 and 9.
    ''' Among available players the best grade wins, and a tie goes to the higher RealF_S(2, iPos).
    ''' Nothing is chosen if the team already holds a player drafted as 100 + iPos.
    ''' </summary>
    Public Sub AIDefSub(iPos As Integer)
        Dim Best As Integer
        Dim Value As Integer
        Dim Pick As Integer
        Dim iDef As Integer
        Dim iDefSub As Integer
        Dim iMaxStarter As Integer
        Dim bGotOne As Boolean
        Dim i As Integer

        Best = 6
        Value = 0
        Pick = 0
        iDef = 6
        iDefSub = 0
        bGotOne = False

        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                Dim iPick As Integer
                ' Only a turned grade above 0 takes part.
                iPick = .Fielding(iPos).Def

                Select Case iPos
                    Case 2, 7, 8, 9
                        iPick = 6 - iPick
                End Select
                If iPick > 0 Then
                    If .Team = 0 Then
                        If iPick < Best Or (iPick = Best And .Stats.RealF_S(2, iPos) > Value) Then
                            Best = iPick
                            Value = .Stats.RealF_S(2, iPos)
                            Pick = i
                        End If
                    Else
                        If .Team = glDraft.Order(glDraft.Pick) Then
                            If .DraftRole = 100 + iPos Then
                                bGotOne = True
                                Exit For
                            Else
                                ' The team's regular is the player with the most starts at iPos.
                                ' iDef keeps the smallest grade among players who set a new starts
                                ' maximum in list order.
                                If .Stats.RealF_S(11, iPos) > iDefSub Then
                                    iDefSub = .Stats.RealF_S(11, iPos)
                                    If iPick < iDef Then iDef = iPick
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next

        ' The replacement must be at least two grades better. A regular graded 4 accepts a free
        ' agent graded 1 or 2 but not 3; with no regular iDef stays 6, so grades up to 4 pass. The
        ' result is role 100 + iPos, and AIType is not set.
        If Best < iDef - 1 And bGotOne = False Then
            glDraft.LastPicked = Pick
            glDraft.DraftRole = 100 + iPos
        End If


    End Sub
    ''' <summary>
    ''' Adds a pinch hitter only after every position 2–10 has AI_Games starts.
    ''' </summary>
    Public Sub FillPH()
        '*** if less than 5 PH already, and there is a PH with an avg gt 0.35, pick him up
        Dim fAvg As Single
        Dim lBest As Integer
        Dim id As Integer
        Dim i As Integer
        Dim iCurrent As Integer
        Dim s As Integer
        Dim missing As Integer

        ' Any position short of AI_Games starts ends the routine; here the DH is held to games
        ' rather than plate appearances.
        For s = 2 To 10
            missing = glDraft.AI_Games - glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(s, 1)
            If missing > 0 Then Exit Sub
        Next

        fAvg = 0
        lBest = 0
        id = 0

        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = 0 Then 'not on a team
                    If .Stats.Real_S(26) > fAvg And .Stats.Real_S(18) > 20 Then
                        fAvg = .Stats.Real_S(26)
                        lBest = i
                    End If
                End If

                ' Counts the team's batters already drafted as role 20.
                If .Team = glDraft.Order(glDraft.Pick) Then
                    If .DraftRole = 20 Then
                        iCurrent = iCurrent + 1
                        id += .Stats.Real_S(18)
                    End If
                End If
            End With
        Next

        ' Picks the available batter with the highest Real_S(26), among those with over 20
        ' Real_S(18), when that value exceeds 0.35 and the team has fewer than 5 role-20 batters.
        If fAvg > 0.35 And iCurrent < 5 Then '**** if there is a pinchhitter over 0.35, then there is a chance
            glDraft.LastPicked = lBest
            glDraft.DraftRole = 20
        End If
    End Sub
    ''' <summary>
    ''' Picks a regular for fielding position iWhich. The winner is the available batter with enough
    ''' starts there and the best PV averaged across positions, weighted by the starts he can
    ''' actually add. When no one has enough starts, the requirement drops by 5 and the search
    ''' repeats.
    ''' </summary>
    Public Sub FillPos(iWhich As Integer, bBodies As Boolean)
        Dim fBest As Single
        Dim lBest As Integer
        Dim Starts As Integer
        Dim id As Integer
        Dim i As Integer
        Dim fTemp As Single
        Dim j As Integer
        Dim s As Integer
        Dim iExist As Integer
        Dim iDef As Integer

        fBest = 0
        lBest = 0

        ' Starts still needed at iWhich. At 160 games with 130 covered this is 30, and the search
        ' then tries 25, 20, 15, 10 and 5 before stopping.
        Starts = glDraft.AI_Games - glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(iWhich, 1)
        iExist = 0

        ' iExist is the best Def among players already drafted for iWhich, turned so that larger
        ' is better: 6 − Def at 3–6 and raw at 2 and 7–9. This runs the opposite way from AIDefSub
        ' but means the same thing.
        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = glDraft.Order(glDraft.Pick) Then
                    If .DraftRole = iWhich Then
                        '**** checking existing player (highest def rating)
                        iDef = .Fielding(iWhich).Def
                        Select Case iWhich
                            Case 3 To 6
                                iDef = 6 - iDef
                        End Select
                        If iDef > iExist Then
                            iExist = iDef
                        End If
                    End If
                End If
            End With
        Next

        Dim OffStarts As Integer

        OffStarts = glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(iWhich, 1)

        Do
            For i = 1 To glBattersDB.Count - 1
                With glBattersDB(i)
                    Dim iAdd As Integer
                    iAdd = 0

                    ' When the team already has all its starts and bBodies is False, the player
                    ' also needs at least 30 Real_S(18).
                    If Starts <= 0 And bBodies = False Then iAdd = 30

                    If .Team = 0 Then
                        ' The team's starts at iWhich plus his may not exceed StartsRatio + 0.1 of
                        ' the games.
                        If (OffStarts + .Stats.RealF_S(11, iWhich)) / glDraft.AI_Games <= (glDraft.StartsRatio + 0.1) Then

                            If .Stats.RealF_S(11, iWhich) >= Starts And .Stats.RealF_S(11, iWhich) > 0 And .Stats.Real_S(18) >= iAdd Then
                                'had enough ABs.. now check for limited starts. 
                                Dim iTotal As Integer

                                iTotal = 0
                                id = 0
                                fTemp = 0

                                For j = 2 To 9
                                    Dim iC As Integer
                                    Dim iMaxC As Integer

                                    iC = CInt(.Stats.RealF_S(11, j))
                                    iMaxC = glDraft.AI_Games - glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(j, 1)
                                    ' Starts per position are capped at what the team still lacks
                                    ' there. A position that is already full (iMaxC ≤ 0) is left
                                    ' uncapped and still weights that PV.
                                    If iC > iMaxC And iMaxC > 0 Then iC = iMaxC

                                    id = id + iC
                                    fTemp = fTemp + (glBattersDB(i).PV(j) * iC)

                                    iTotal = iTotal + iC
                                Next j

                                ' Turns the weighted sum into an average PV per counted start.
                                fTemp = fTemp / id

                                ' While no drafted player at iWhich grades 4 or more, a defence
                                ' bonus of 0.01 per grade above 2 is added; grade 5 adds 0.03.
                                If iExist < 4 Then
                                    iDef = .Fielding(iWhich).Def
                                    Select Case iWhich
                                        Case 3 To 6
                                            iDef = 6 - iDef
                                    End Select
                                    If iDef > 2 Then
                                        fTemp = fTemp + (0.01 * (iDef - 2))
                                    End If
                                End If

                                If fTemp > fBest Then
                                    fBest = fTemp
                                    lBest = i
                                End If
                            End If

                        End If
                    End If
                End With
            Next

            If lBest > 0 Then
                glDraft.LastPicked = lBest
                glDraft.DraftRole = iWhich
                Exit Do
            End If

            ' The search ends once Starts reaches 0, without a pass at 0.
            Starts = Starts - 5
            If Starts <= 0 Then Exit Do
        Loop
    End Sub
    ''' <summary>
    ''' Reports whether team iT uses the DH; the default is the team on the clock. In league play,
    ''' glSeasonOptions.DH = 1 reads the team's own DH setting and any other value reads its
    ''' conference's. Single-team drafts always read the team's own setting. Any positive value
    ''' means True.
    ''' </summary>
    Public Function isDHTeam(Optional iT As Integer = 0) As Boolean
        Dim i As Integer

        If iT = 0 Then
            iT = glDraft.Order(glDraft.Pick)
        End If

        If glDraft.SingleTeam = False Then
            If glSeasonOptions.DH = 1 Then
                i = glTeamsDB(iT).DH
            Else
                i = glConfDB(glTeamsDB(iT).Conf).DH
            End If
        Else
            i = glTeamsDB(iT).DH
        End If

        Return i > 0
    End Function
    ''' <summary>
    ''' Picks the available batter with the highest Real_S(26) among those whose Real_S(18) covers
    ''' the DH plate appearances still needed. Each empty pass lowers that need by 20 until it
    ''' reaches 0. Role 110.
    ''' </summary>
    Public Sub FillDH()
        '*** if there is a DH with a starts profile, pick him up
        Dim fAvg As Single
        Dim lBest As Integer
        Dim fTemp As Integer
        Dim i As Integer

        fAvg = 0
        lBest = 0
        ' Need = games × 4.1 minus the team's DH total, rounded by CInt; at 160 games with 400
        ' covered that is 656 − 400 = 256. A need that is already 0 or less still gets one pass,
        ' in which every available batter qualifies.
        fTemp = CInt(glDraft.AI_Games * 4.1 - glDraft.Teams(glDraft.Order(glDraft.Pick)).OffPos(10, 1))
        Do
            For i = 1 To glBattersDB.Count - 1
                With glBattersDB(i)
                    If .Team = 0 Then 'not on a team
                        If .Stats.Real_S(18) >= fTemp Then
                            If .Stats.Real_S(26) > fAvg Then
                                fAvg = .Stats.Real_S(26)
                                lBest = i
                            End If
                        End If
                    End If
                End With
            Next
            If lBest > 0 Then
                glDraft.LastPicked = lBest
                glDraft.DraftRole = 110
                Exit Do
            End If

            fTemp = fTemp - 20
            If fTemp <= 0 Then Exit Do
        Loop
    End Sub
    ''' <summary>
    ''' Picks a starting pitcher when the team lacks starts, trying four tiers in turn. First the
    ''' lowest PV among pitchers whose starts cover the whole gap, then the highest WAR among those
    ''' with 15 or more starts. Then the lowest PoolRank, and last the most starts. Every tier keeps
    ''' the team's starts plus his within StartsRatio + 0.1 of the games. Role 11.
    ''' </summary>
    Public Sub FillStarters()
        '*** if starts are still missing, go after SP.
        Dim lBest As Integer
        Dim fPV As Single
        Dim i As Integer
        Dim missing As Integer

        fPV = -100
        lBest = 0

        ' Missing starts: 160 games with 120 covered gives 40. Zero or less exits with no pick.
        missing = glDraft.AI_Games - glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(1, 1)

        If missing <= 0 Then Exit Sub
        Dim iCurrent As Integer
        iCurrent = glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(1, 1)
        fPV = 9999
        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = 0 Then
                    ' With StartsRatio 1.0 the cap is 1.1. At 160 games a team with 120 starts can
                    ' therefore take a 55-start pitcher (175/160) but not a 60-start one
                    ' (180/160).
                    If (iCurrent + .Stats.Real_S(4)) / glDraft.AI_Games <= (glDraft.StartsRatio + 0.1) Then
                        If .Stats.Real_S(4) >= missing Then
                            ' Pitcher PV is minimized in this tier.
                            If .PV < fPV Then
                                fPV = .PV
                                lBest = i
                            End If
                        End If
                    End If
                End If
            End With
        Next

        If lBest > 0 Then
            glDraft.LastPicked = lBest
            glDraft.DraftRole = 11
        Else
            fPV = -9999
            For i = 1 To glPitchersDB.Count - 1
                With glPitchersDB(i)
                    If .Team = 0 Then
                        If (iCurrent + .Stats.Real_S(4)) / glDraft.AI_Games <= (glDraft.StartsRatio + 0.1) Then
                            ' Second tier: 15 starts is enough, and the largest WAR wins.
                            If .Stats.Real_S(4) >= 15 Then
                                If .WAR > fPV Then
                                    fPV = .WAR
                                    lBest = i
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            If lBest > 0 Then
                glDraft.LastPicked = lBest
                glDraft.DraftRole = 11
            Else
                fPV = 99999
                For i = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(i)
                        If .Team = 0 Then
                            ' Third tier drops the starts requirement and ranks by PoolRank, lower
                            ' winning.
                            If .Stats.Real_S(4) >= 0 Then
                                If (iCurrent + .Stats.Real_S(4)) / glDraft.AI_Games <= (glDraft.StartsRatio + 0.1) Then
                                    If .PoolRank < fPV Then
                                        fPV = .PoolRank
                                        lBest = i
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
                If lBest > 0 Then
                    glDraft.LastPicked = lBest
                    glDraft.DraftRole = 11
                Else
                    fPV = 0
                    For i = 1 To glPitchersDB.Count - 1
                        With glPitchersDB(i)
                            If .Team = 0 Then
                                If .Stats.Real_S(4) >= 0 Then
                                    If (iCurrent + .Stats.Real_S(4)) / glDraft.AI_Games <= (glDraft.StartsRatio + 0.1) Then
                                        If .Stats.Real_S(4) > fPV Then
                                            fPV = .Stats.Real_S(4)
                                            lBest = i
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Next
                    If lBest > 0 Then
                        glDraft.LastPicked = lBest
                        glDraft.DraftRole = 11
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks a depth arm with at least one start and at least iR innings (Real_S(8)/3) under the
    ''' starts cap. The first pass takes the lowest PV and the second the most innings. The pick is
    ''' recorded as role 12, long reliever, in both DraftRole and AIType.
    ''' </summary>
    Public Sub FillStarterBodies(iR As Integer)
        Dim fPV As Single
        Dim lBest As Integer
        Dim i As Integer
        Dim iCurrent As Integer
        Dim j As Integer
        Dim iChance As Integer

        fPV = 9999
        lBest = 0
        iCurrent = glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(1, 1)
        iChance = 1

        For j = 1 To 2
            fPV = 9999
            lBest = 0
            If j = 2 Then fPV = 0

            For i = 1 To glPitchersDB.Count - 1
                With glPitchersDB(i)
                    If .Team = 0 Then
                        If .Stats.Real_S(4) > 0 Then
                            If ((iCurrent + .Stats.Real_S(4)) / glDraft.AI_Games <= (glDraft.StartsRatio + 0.1)) Then
                                If .Stats.Real_S(8) / 3 >= iR Then
                                    If j = 2 Then 'level 2, pick based on innings pitched
                                        If .Stats.Real_S(8) / 3 > fPV Then
                                            fPV = .Stats.Real_S(8) / 3
                                            lBest = i
                                        End If
                                    Else
                                        If .PV < fPV Then
                                            fPV = .PV
                                            lBest = i
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next

            If lBest > 0 Then
                glDraft.LastPicked = lBest
                Exit For
            End If
        Next j

        If lBest > 0 Then
            glDraft.DraftRole = 12
            glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = 12
        End If
    End Sub
    ''' <summary>
    ''' Picks a reliever to cover iR relief innings. Pass 1 takes roles 2–3 needing the full iR.
    ''' Passes 2 and 3 also admit role 4 and need iR/2 and iR/3, e.g. 160, 80 and 53. Within a pass
    ''' the lowest PV wins, under the starts cap. The recorded role is 10 plus fGetPitcherRole.
    ''' </summary>
    Public Sub FillMiddleBodies(iR As Integer)
        Dim fPV As Single
        Dim lBest As Integer
        Dim i As Integer
        Dim iCurrent As Integer
        Dim j As Integer

        fPV = 9999
        lBest = 0
        iCurrent = glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(1, 1)
        For j = 1 To 3
            fPV = 9999
            lBest = 0
            If j = 4 Then fPV = 0

            For i = 1 To glPitchersDB.Count - 1
                With glPitchersDB(i)
                    If .Team = 0 Then
                        Dim iType As Integer
                        iType = fGetPitcherRole(i)
                        Dim bOK As Boolean
                        Dim iTR As Integer

                        bOK = True
                        iTR = iR

                        Select Case j
                            Case 1
                                If iType <> 3 And iType <> 2 Then bOK = False
                            Case 2, 3  'long/mid
                                If iType <> 3 And iType <> 2 And iType <> 4 Then bOK = False
                            Case 4 'setup
                        End Select

                        Select Case j
                            Case 1
                                iTR = iR
                            Case 2
                                ' Assigning to an Integer rounds: iR 161 gives 80 in pass 2 (80.5
                                ' rounds to even) and 54 in pass 3.
                                iTR = (iR / 2)
                            Case 3
                                iTR = (iR / 3)
                            Case 4
                                iTR = 0
                        End Select

                        ' Same starts-ratio cap as the starter routines, even for relievers.
                        If (iCurrent + .Stats.Real_S(4)) / glDraft.AI_Games > (glDraft.StartsRatio + 0.1) Then bOK = False

                        If bOK = True Then
                            Dim iRIP As Integer

                            iRIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))

                            If j = 4 Then
                                iRIP = .Stats.Real_S(8) / 3
                            End If

                            If iRIP >= iTR Then
                                If j = 4 Then
                                    If iRIP > fPV Then fPV = iRIP : lBest = i
                                Else
                                    If .PV < fPV Then
                                        fPV = .PV
                                        lBest = i
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next

            If lBest > 0 Then
                glDraft.LastPicked = lBest
                Exit For
            End If
        Next

        If lBest > 0 Then
            glDraft.DraftRole = 10 + fGetPitcherRole(lBest)
            glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = glDraft.DraftRole
        End If
    End Sub
    ''' <summary>
    ''' Picks an available long or middle reliever (role 2 or 3) with over 15 relief innings.
    ''' Candidates are scored as PV + (70 − relief innings)/50, smallest first. 20 innings adds 1.0,
    ''' 70 adds nothing, and more than 70 lowers the score. The recorded role is 10 plus
    ''' fGetPitcherRole.
    ''' </summary>
    Public Sub FillMiddleLong()
        Dim fPV As Single
        Dim lBest As Integer
        Dim i As Integer
        Dim iCurrent As Integer
        Dim iRelIP As Integer
        Dim j As Integer

        fPV = 9999
        lBest = 0

        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = 0 Then
                    If fGetPitcherRole(i) = 2 Or fGetPitcherRole(i) = 3 Then
                        iRelIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                        If iRelIP > 15 Then 'don't fill with long relief (ie spot starter)
                            Dim fValue As Single
                            fValue = ((70 - iRelIP) / 50)
                            Dim fC As Single
                            fC = .PV + fValue
                            If fC < fPV Then
                                fPV = fC
                                lBest = i
                            End If
                        End If
                    End If
                End If
            End With
        Next

        If lBest > 0 Then
            glDraft.LastPicked = lBest
            glDraft.DraftRole = 10 + fGetPitcherRole(lBest)
            glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = glDraft.DraftRole
        End If
    End Sub
    ''' <summary>
    ''' The setup target is 2.5 per game shared with closers, e.g. 400 at 160 games, less the team's
    ''' PitchPos(4,1) and (5,1). Tiers run in turn: setup men (role 4) whose relief innings cover
    ''' the shortfall, lowest score; then any closer (role 5), lowest score; then role 4 or 5 with
    ''' the most relief innings. Scores work as in FillMiddleLong. Role 14.
    ''' </summary>
    Public Sub FillSetup()
        '*** if setup innings are missing, get a setup man, else a closer type
        Dim fPV As Single
        Dim lBest As Integer
        Dim i As Integer
        Dim missing As Integer

        fPV = 9999
        lBest = 0

        missing = CInt((glDraft.AI_Games * 2.5) - (glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(4, 1)) - (glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(5, 1)))

        If missing <= 0 Then Exit Sub

        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = 0 Then
                    If fGetPitcherRole(i) = 4 Then
                        Dim iRelIP As Integer
                        iRelIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                        Dim fValue As Single
                        fValue = ((70 - iRelIP) / 50)
                        Dim fC As Single
                        fC = .PV + fValue
                        ' A candidate must both beat the best score and cover the whole shortfall
                        ' alone.
                        If fC < fPV And iRelIP >= missing Then
                            fPV = fC
                            lBest = i
                        End If
                    End If
                End If
            End With
        Next
        If lBest > 0 Then
            glDraft.LastPicked = lBest
            glDraft.DraftRole = 14
        Else
            For i = 1 To glPitchersDB.Count - 1
                With glPitchersDB(i)
                    If .Team = 0 Then
                        If fGetPitcherRole(i) = 5 Then
                            Dim iRelIP As Integer
                            iRelIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                            Dim fValue As Single
                            fValue = ((70 - iRelIP) / 50)
                            Dim fC As Single
                            fC = .PV + fValue
                            If fC < fPV Then
                                fPV = fC
                                lBest = i
                            End If
                        End If
                    End If
                End With
            Next
            If lBest > 0 Then
                glDraft.LastPicked = lBest
                glDraft.DraftRole = 14
            Else
                fPV = 0
                For i = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(i)
                        If .Team = 0 Then
                            If fGetPitcherRole(i) = 4 Or fGetPitcherRole(i) = 5 Then
                                Dim iRelIP As Integer
                                iRelIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                                ' The last tier ignores PV and takes the pitcher with the most
                                ' relief innings.
                                If iRelIP > fPV Then
                                    fPV = iRelIP
                                    lBest = i
                                End If
                            End If
                        End If

                    End With
                Next
                If lBest > 0 Then
                    glDraft.LastPicked = lBest
                    glDraft.DraftRole = 14
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The closer target is 7/16 per game, 70 at 160 games, less PitchPos(5,1). The routine first
    ''' tries a role-5 pitcher whose relief innings cover the shortfall, then any role-5 pitcher,
    ''' taking the lowest score each time. Role 15.
    ''' </summary>
    Public Sub FillCloser()
        '*** if closer innings are missing, get a closer
        Dim fPV As Single
        Dim lBest As Integer
        Dim i As Integer
        Dim missing As Integer

        fPV = 9999
        lBest = 0

        missing = CInt(glDraft.AI_Games / 16 * 7 - (glDraft.Teams(glDraft.Order(glDraft.Pick)).PitchPos(5, 1)))

        If missing <= 0 Then Exit Sub

        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = 0 Then
                    If fGetPitcherRole(i) = 5 Then
                        Dim iRelIP As Integer
                        iRelIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                        Dim fValue As Single
                        fValue = ((70 - iRelIP) / 50)
                        Dim fC As Single
                        fC = .PV + fValue
                        ' Same score as FillSetup: PV plus a penalty for relief innings below 70.
                        If fC < fPV And iRelIP >= missing Then
                            fPV = fC
                            lBest = i
                        End If
                    End If
                End If
            End With
        Next
        If lBest > 0 Then
            glDraft.LastPicked = lBest
            glDraft.DraftRole = 15
        Else
            For i = 1 To glPitchersDB.Count - 1
                With glPitchersDB(i)
                    If .Team = 0 Then
                        If fGetPitcherRole(i) = 5 Then
                            Dim iRelIP As Integer
                            iRelIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                            Dim fValue As Single
                            fValue = ((70 - iRelIP) / 50)
                            Dim fC As Single
                            fC = .PV + fValue
                            If fC < fPV Then
                                fPV = fC
                                lBest = i
                            End If
                        End If
                    End If
                End With
            Next
            If lBest > 0 Then
                glDraft.LastPicked = lBest
                glDraft.DraftRole = 15
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks the lowest-PV available setup man (role 4), first requiring at least 20 relief innings
    ''' and then 10. Sets role 14 in both DraftRole and AIType.
    ''' </summary>
    Public Sub FillSetupBodies()
        Dim fPV As Single
        Dim lBest As Integer
        Dim i As Integer
        Dim j As Integer

        fPV = 9999
        lBest = 0

        For j = 1 To 2
            For i = 1 To glPitchersDB.Count - 1
                With glPitchersDB(i)
                    If .Team = 0 Then
                        If fGetPitcherRole(i) = 4 Then
                            Dim iRelIP As Integer
                            iRelIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                            Dim fC As Single
                            fC = .PV
                            ' 30 − j × 10 gives 20 on the first pass and 10 on the second.
                            If fC < fPV And iRelIP >= (30 - j * 10) Then
                                fPV = fC
                                lBest = i
                            End If
                        End If
                    End If
                End With
            Next

            If lBest > 0 Then
                glDraft.LastPicked = lBest
                glDraft.DraftRole = 14
                glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = glDraft.DraftRole
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Overload without an innings requirement: the lowest PV among available pitchers with more
    ''' than 3 starts, and no starts-ratio cap. Role 11, set in AIType as well.
    ''' </summary>
    Public Sub FillStarterBodies()
        Dim fPV As Single
        Dim lBest As Integer
        Dim i As Integer

        fPV = 9999
        lBest = 0

        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = 0 Then
                    If .Stats.Real_S(4) > 3 Then
                        Dim fC As Single
                        fC = .PV
                        If fC < fPV Then
                            fPV = fC
                            lBest = i
                        End If
                    End If
                End If
            End With
        Next

        If lBest > 0 Then
            glDraft.LastPicked = lBest
            glDraft.DraftRole = 11
            glDraft.Teams(glDraft.Order(glDraft.Pick)).AIType = glDraft.DraftRole
        End If
    End Sub
    ''' <summary>
    ''' Picks the best available player for slot iPos and sets LastPicked and DraftRole but not
    ''' AIType. Batters need more than a third (catcher) or half (3–9) of the games in RealF_T(11,
    ''' iPos), or half in DH lineup games, and the highest PV(iPos) wins. Starters need 20 or more
    ''' Real_S(11) and win on WAR. Setup men and closers need 50 and 40 relief innings and win on
    ''' the highest PV + (70 − relief)/50.
    ''' </summary>
    Public Sub AIPickPos(iPos As Integer)
        Dim lBest As Integer
        Dim fBest As Single
        Dim i As Integer

        lBest = 0
        fBest = 0

        With glDraft.Teams(glDraft.Order(glDraft.Pick))
            Select Case iPos
                Case 2 To 10
                    For i = 1 To glBattersDB.Count - 1
                        With glBattersDB(i)
                            If .Team = 0 Then
                                Select Case iPos
                                    Case 2
                                        ' At 160 games a catcher needs over 53.3 and other
                                        ' positions over 80. fBest starts at 0, so only a positive
                                        ' PV can win.
                                        If .PV(iPos) > fBest And .Stats.RealF_T(11, iPos) > (glDraft.AI_Games / 3) Then
                                            lBest = i
                                            fBest = .PV(iPos)
                                        End If
                                    Case 3 To 9
                                        If .PV(iPos) > fBest And .Stats.RealF_T(11, iPos) > (glDraft.AI_Games / 2) Then
                                            lBest = i
                                            fBest = .PV(iPos)
                                        End If
                                    Case 10
                                        If .PV(iPos) > fBest And .Stats.LineupG(10, 0) > (glDraft.AI_Games / 2) Then
                                            lBest = i
                                            fBest = .PV(iPos)
                                        End If

                                End Select
                            End If
                        End With
                    Next

                    If lBest > 0 Then
                        glDraft.LastPicked = lBest
                        glDraft.DraftRole = iPos
                    End If
                Case 11 To 15
                    For i = 1 To glPitchersDB.Count - 1
                        With glPitchersDB(i)
                            If .Team = 0 Then
                                Select Case iPos
                                    Case 11
                                        ' Codes 12 and 13 have no case here, so they never find a
                                        ' player.
                                        If .Stats.Real_S(11) >= 20 Then
                                            If .WAR > fBest Then
                                                fBest = .WAR
                                                lBest = i
                                            End If
                                        End If
                                    Case 14
                                        Dim iRelIP As Integer
                                        iRelIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                                        Dim fValue As Single
                                        fValue = ((70 - iRelIP) / 50)
                                        Dim fC As Single
                                        fC = .PV + fValue
                                        If fC > fBest And iRelIP >= 50 Then
                                            fBest = fC
                                            lBest = i
                                        End If
                                    Case 15
                                        Dim iRelIP As Integer
                                        iRelIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                                        Dim fValue As Single
                                        fValue = ((70 - iRelIP) / 50)
                                        Dim fC As Single
                                        fC = .PV + fValue
                                        If fC > fBest And iRelIP >= 40 Then
                                            fBest = fC
                                            lBest = i
                                        End If
                                End Select
                            End If
                        End With
                    Next
                    If lBest > 0 Then
                        glDraft.LastPicked = lBest
                        glDraft.DraftRole = iPos
                    End If
            End Select
        End With
    End Sub
End Module
