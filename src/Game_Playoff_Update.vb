' Runs the playoff bracket between games. After a game it tallies the series between the two teams
' in glGA(glData.RTSGame), cancels later games between them once one side reaches the wins needed,
' and moves the winner to its next slot in glPlayoff.POTeams. When every schedule entry is
' archived and the last round is not 5, it reseeds the next round's slots, appends that round's
' series to glScheduleDB, and refreshes team game lists, rosters and rotations. Bracket slots are
' fixed ranges: 1-32 for round 1, then 33-48, 49-56, 57-60 and 61-62 for rounds 2 to 5. A dialog
' lets the user swap two teams within a round; the clicked round and team are held in module
' fields between opening the dialog and the handler that applies the swap.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Game_Playoff_Update
    ''' <summary>
    ''' Team picked in Playoff_Edit from the clicked element's tag; Playoff_Change_OK reads it with
    ''' mRoundFrom, so the dialog must be opened first.
    ''' </summary>
    Dim mTeamFrom As Integer = 0
    ''' <summary>
    ''' Dialog shared by Playoff_Edit and both button handlers, which close whichever instance
    ''' Playoff_Edit last created.
    ''' </summary>
    Dim msg As New w_message
    Dim mRoundFrom As Integer = 0
    ''' <summary>
    ''' Returns True only when it built a new playoff round; it returns False otherwise, including
    ''' when a series ends but other games remain.
    ''' </summary>
    Public Function fUpdatePlayOffSchedule() As Boolean
        Dim i As Integer, mVictories(1) As Integer, j As Integer, winner As Integer = -1, dirty As Boolean, deleted As Boolean
        fUpdatePlayOffSchedule = False
        ' Index 0 of the schedule is never used here. Counting runs in schedule order, so the
        ' clinch check below sees the running totals after each archived game.
        For i = 1 To glScheduleDB.Count - 1
            If glScheduleDB(i).Archived And glScheduleDB(i).Cancelled = False Then
                If glScheduleDB(i).Team(0) = glGA(glData.RTSGame).Team(0).id Then
                    If glScheduleDB(i).Team(1) = glGA(glData.RTSGame).Team(1).id Then
                        ' A tie is credited to the second listed team, since only a strictly
                        ' higher Score(0,0) credits Team(0).
                        If glScheduleDB(i).Score(0, 0) > glScheduleDB(i).Score(0, 1) Then
                            mVictories(0) = mVictories(0) + 1
                        Else
                            mVictories(1) = mVictories(1) + 1
                        End If
                    End If
                End If
                ' Same pairing with the teams listed the other way round, so the credit is
                ' swapped.
                If (glScheduleDB(i).Team(0) = glGA(glData.RTSGame).Team(1).id) Then
                    If glScheduleDB(i).Team(1) = glGA(glData.RTSGame).Team(0).id Then
                        If glScheduleDB(i).Score(0, 0) > glScheduleDB(i).Score(0, 1) Then
                            mVictories(1) = mVictories(1) + 1
                        Else
                            mVictories(0) = mVictories(0) + 1
                        End If
                    End If
                End If
                If glSeasonOptions.Exhibition Then
                    ' Wins needed are half the schedule's Count, rounded down; Count includes the
                    ' unused index 0, so 7 games (Count 8) need 4 wins.
                    If mVictories(0) = Math.Floor((glScheduleDB.Count - 1 + 1) / 2) Then
                        winner = 0
                    End If
                    If mVictories(1) = Math.Floor((glScheduleDB.Count - 1 + 1) / 2) Then
                        winner = 1
                    End If
                Else
                    ' Wins needed are half of series length plus one, rounded down: a 7-game
                    ' series needs 4 and a 5-game series needs 3. The round is taken from the
                    ' current game's schedule entry.
                    If mVictories(0) = Math.Floor((glPlayoff.SeriesLength(glScheduleDB(glGA(glData.RTSGame).id).Round) + 1) / 2) Then
                        winner = 0
                    End If
                    If mVictories(1) = Math.Floor((glPlayoff.SeriesLength(glScheduleDB(glGA(glData.RTSGame).id).Round) + 1) / 2) Then
                        winner = 1
                    End If
                End If
                If winner > -1 Then 'cancel games that are no longer needed because the series was closed out
                    ' Only entries after the clinching game are touched. Marking them archived as
                    ' well as cancelled keeps them out of the count and lets the all-archived
                    ' check below pass.
                    For j = i + 1 To glScheduleDB.Count - 1
                        If glScheduleDB(j).Team(0) = glGA(glData.RTSGame).Team(0).id Then
                            If glScheduleDB(j).Team(1) = glGA(glData.RTSGame).Team(1).id Then
                                glScheduleDB(j).Cancelled = True
                                glScheduleDB(j).Archived = True
                                deleted = True
                            End If
                        End If
                        If (glScheduleDB(j).Team(0) = glGA(glData.RTSGame).Team(1).id) Then
                            If glScheduleDB(j).Team(1) = glGA(glData.RTSGame).Team(0).id Then
                                glScheduleDB(j).Cancelled = True
                                glScheduleDB(j).Archived = True
                                deleted = True
                            End If
                        End If
                    Next j
                End If
            End If
        Next i
        If (winner <> -1) And (glSeasonOptions.Exhibition = False) Then
            ' Round 5 has no further slot to move into.
            If glScheduleDB(glGA(glData.RTSGame).id).Round <> 5 Then 'move winner up to next round
                ' Scanning downward finds the winner's latest slot first. The next slot is 32 plus
                ' half of (slot + 1), rounded down: slot 5 goes to 35, slot 33 to 49, and slot 57
                ' to 61.
                For j = 62 To 1 Step -1
                    If glPlayoff.POTeams(j) = glGA(glData.RTSGame).Team(winner).id Then
                        Dim x As Integer = 32 + Math.Floor((j + 1) / 2)
                        glPlayoff.POTeams(x) = glGA(glData.RTSGame).Team(winner).id
                        Exit For
                    End If
                Next j
            End If
        End If
        ' Starters are cleared for cancelled games only when this call cancelled some.
        If deleted Then
            ClearPitchers(glGA(glData.RTSGame).Team(0).id)
            ClearPitchers(glGA(glData.RTSGame).Team(1).id)
        End If
        ' dirty ends True only if every schedule entry is archived; exhibitions never build a new
        ' round.
        dirty = True
        For i = 1 To glScheduleDB.Count - 1
            If glScheduleDB(i).Archived = False Then dirty = False
        Next i
        If glSeasonOptions.Exhibition Then dirty = False
        If dirty = True And glScheduleDB(glScheduleDB.Count - 1).Round <> 5 Then
            fUpdatePlayOffSchedule = True
            ' Order matters here. Slots are reseeded before AddToPlayoffSchedule pairs them, and
            ' the new games are appended to the end, so sorting and rebuilding team game lists
            ' follow. SetPlayoffRoster reads glTeamGamesDB, so it runs after SetTeamGames.
            ReSeed()
            AddToPlayoffSchedule()
            SortSchedule()
            SetTeamGames()
            If glSeasonOptions.Roster25 Then SetPlayoffRoster()
            For i = 1 To glTeamsDB.Count - 1
                SetRotations(i)
            Next i
        End If
    End Function
    ''' <summary>
    ''' Recomputes pitcher rest from the round before the last scheduled round by reloading each of
    ''' its games. It then clears the NeedRestRedo flag and resets every team's rotation.
    ''' </summary>
    Public Sub ReDoRest()
        Dim r As Integer, tr As Integer, i As Integer, k As Integer
        r = glScheduleDB(glScheduleDB.Count - 1).Round
        For tr = 1 To glScheduleDB.Count - 1
            If glScheduleDB(tr).Round = (r - 1) Then
                ' Later reads go through glGA(glData.RTSGame), so this load must come first.
                fLoad_GA(tr, 0, True)
                For i = 0 To 1
                    For k = 1 To glGA(glData.RTSGame).Team(i).PitchStats.Count - 1
                        ' The first pitcher line for each side goes to SetRest and every later
                        ' line to SetRelRest with the side index. PitchRosterID maps the stat
                        ' entry to its glPitchersDB index.
                        If k = 1 Then
                            Game_Finish.SetRest(glPitchersDB(glGA(glData.RTSGame).Team(i).PitchRosterID(glGA(glData.RTSGame).Team(i).PitchStats(k).id)).id, glGA(glData.RTSGame).Team(i).PitchStats(k).IP(0))
                        Else
                            Game_Finish.SetRelRest(glPitchersDB(glGA(glData.RTSGame).Team(i).PitchRosterID(glGA(glData.RTSGame).Team(i).PitchStats(k).id)).id, glGA(glData.RTSGame).Team(i).PitchStats(k).IP(0), i)
                        End If
                    Next k
                Next i
            End If
        Next tr
        glData.NeedRestRedo = False
        For i = 1 To glTeamsDB.Count - 1
            SetRotations(i)
        Next i
    End Sub
    ''' <summary>
    ''' The sender's Tag must be "round:team"; Val turns a non-numeric part into 0.
    ''' </summary>
    Public Sub Playoff_Edit(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim temp() As String, i As Integer, j As Integer, k As Integer, foundone As Boolean, t(0) As Integer, tc As Integer = 0, work As Boolean
        temp = Split(CType(sender, FrameworkElement).Tag, ":")
        mTeamFrom = Val(temp(1))
        mRoundFrom = Val(temp(0))
        msg = New w_message
        ' Collects each distinct team other than the clicked one from that round's schedule
        ' entries into t(1..tc). t(0) is unused, so a round with no games leaves tc at 0 and only
        ' Cancel is shown.
        For i = 1 To glScheduleDB.Count - 1
            With glScheduleDB(i)
                If .Round = mRoundFrom Then
                    For j = 0 To 1
                        foundone = (.Team(j) <> mTeamFrom)
                        For k = 1 To tc
                            If .Team(j) = t(k) Then foundone = False
                        Next k
                        If foundone Then
                            tc = tc + 1
                            ReDim Preserve t(tc)
                            t(tc) = .Team(j)
                        End If
                    Next j
                End If
            End With
        Next i
        work = False
        ' Bubble sort by team name, repeated until a pass makes no swap.
        Do
            work = True
            For i = 1 To tc - 1
                If glTeamsDB(t(i)).Name > glTeamsDB(t(i + 1)).Name Then
                    Dim z As Integer = t(i)
                    t(i) = t(i + 1)
                    t(i + 1) = z
                    work = False
                End If
            Next i
        Loop Until work = True
        With msg
            .Owner = glSeasonW
            .SizeToContent = SizeToContent.WidthAndHeight
            .WindowStartupLocation = WindowStartupLocation.CenterOwner
            Dim g As New Grid
            g.Margin = New Thickness(GetThickness(4))
            .bdr_message.Child = g
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(GetThickness(6))
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent

            ' Rows hold the title, "Swap", the clicked team, "With", one button per candidate team
            ' tagged with its id, and then Cancel.
            SetGrid(g, 7 + tc, 1, 0, "1")
            AddGridTB(g, "Playoff Editing", Brushes.Black, 0, 0, "CB", 12, 1, 1, "", "")
            AddGridTB(g, "Swap", Brushes.Black, 1, 0, "CB", 12, 1, 1, "", "")
            AddGridTB(g, glTeamsDB(mTeamFrom).Name, Brushes.Black, 2, 0, "CB", 12, 1, 1, "", "")
            AddGridTB(g, "With", Brushes.Black, 3, 0, "CB", 12, 1, 1, "", "")
            For i = 1 To tc
                g.Children.Add(AddButton(glTeamsDB(t(i)).Name, t(i), 97, 3 + i, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 10, 1, True, False, False))
            Next i
            g.Children.Add(AddButton("Cancel", "2", 98, 3 + tc + 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 10, 1, True, False, False))
        End With
        ' Modal, so this call returns only after a handler closes msg.
        msg.ShowDialog()
    End Sub
    ''' <summary>
    ''' Swaps the clicked team with the chosen team (the button's tag) in every schedule entry and
    ''' bracket slot of the stored round, then refreshes game lists and redraws the bracket.
    ''' </summary>
    Public Sub Playoff_Change_OK(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim newt As Integer = Val(CType(sender, FrameworkElement).Tag), i As Integer, j As Integer
        For i = 1 To glScheduleDB.Count - 1
            With glScheduleDB(i)
                If .Round = mRoundFrom Then
                    For j = 0 To 1
                        ' The Else makes each position swap only once, so a game between the two
                        ' teams just has its sides exchanged.
                        If .Team(j) = mTeamFrom Then
                            .Team(j) = newt
                        Else
                            If .Team(j) = newt Then .Team(j) = mTeamFrom
                        End If
                    Next j
                End If
            End With
        Next i
        ' Slot range of the round; round 1 and any round not listed below use 1-32.
        Dim s As Integer = 1, e2 As Integer = 32
        Select Case mRoundFrom
            Case 2
                s = 33 : e2 = 48
            Case 3
                s = 49 : e2 = 56
            Case 4
                s = 57 : e2 = 60
            Case 5
                s = 61 : e2 = 62
        End Select
        For i = s To e2
            If glPlayoff.POTeams(i) = mTeamFrom Then
                glPlayoff.POTeams(i) = newt
            Else
                If glPlayoff.POTeams(i) = newt Then glPlayoff.POTeams(i) = mTeamFrom
            End If
        Next i
        SetTeamGames()
        msg.Close()
        DisplayBracket()
    End Sub
    Public Sub Playoff_Change_Cancel(sender As Object, e As System.Windows.RoutedEventArgs)
        msg.Close()
    End Sub
    ''' <summary>
    ''' For each player on a team (team above 0), copies Profile.INJ(1,0) into INJ(j,0) for every
    ''' team game j that is neither archived nor cancelled. Games(0) holds the count of the team's
    ''' games.
    ''' </summary>
    Public Sub SetPlayoffRoster()
        Dim i As Integer, t As Integer, j As Integer
        For i = 1 To glBattersDB.Count - 1
            t = glBattersDB(i).Team
            If t > 0 Then
                For j = 1 To glTeamGamesDB(t).Games(0)
                    If (Not (glScheduleDB(glTeamGamesDB(t).Games(j)).Archived Or glScheduleDB(glTeamGamesDB(t).Games(j)).Cancelled)) Then
                        glBattersDB(i).Profile.INJ(j, 0) = glBattersDB(i).Profile.INJ(1, 0)
                    End If
                Next j
            End If
        Next i
        For i = 1 To glPitchersDB.Count - 1
            t = glPitchersDB(i).Team
            If t > 0 Then
                For j = 1 To glTeamGamesDB(t).Games(0)
                    If (Not (glScheduleDB(glTeamGamesDB(t).Games(j)).Archived Or glScheduleDB(glTeamGamesDB(t).Games(j)).Cancelled)) Then
                        glPitchersDB(i).Profile.INJ(j, 0) = glPitchersDB(i).Profile.INJ(1, 0)
                    End If
                Next j
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Zeroes Profile.Starter(i) for every pitcher of team sT at each position i in the team's game
    ''' list whose schedule entry is cancelled.
    ''' </summary>
    Public Sub ClearPitchers(ByVal sT As Integer)
        Dim i As Integer, j As Integer
        For i = 1 To glTeamGamesDB(sT).Games(0)
            If glScheduleDB(glTeamGamesDB(sT).Games(i)).Cancelled Then
                For j = 1 To glPitchersDB.Count - 1
                    If glPitchersDB(j).Team = sT Then glPitchersDB(j).Profile.Starter(i) = 0
                Next j
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Reorders the next round's bracket slots by seed, pairing the best remaining seed against the
    ''' worst. It exits when no seed at indexes 1-62 is positive, and before a final when the
    ''' bracket is split.
    ''' </summary>
    Public Sub ReSeed()
        ' t and r hold up to 16 teams, the size of round 2's slot range.
        Dim t(16) As Integer, r(16) As Integer, tc As Integer, i As Integer, j As Integer, k As Integer, c As String, s As Integer, e As Integer, work As Boolean, temp As Boolean, brackets As Integer
        For i = 1 To 62
            If glPlayoff.Seed(i) > 0 Then work = True : Exit For
        Next i
        If work = False Then Exit Sub
        work = False
        Dim r2 As Integer = glScheduleDB(glScheduleDB.Count - 1).Round + 1
        If r2 = 5 And glPlayoff.SplitBracket = True Then Exit Sub
        s = 0 : e = 0 : brackets = 1
        If glPlayoff.SplitBracket Then brackets = 2
        ' With a split bracket each half is reseeded on its own: round 2 as 33-40 and 41-48, round
        ' 3 as 49-52 and 53-56, and round 4 as 57-58 and 59-60.
        For k = 1 To brackets
            Select Case r2
                Case 2
                    If glPlayoff.SplitBracket = False Then
                        s = 33 : e = 48
                        c = "11061403100715021205130409081601"
                    Else
                        s = 33 + (k - 1) * 8 : e = s + 7
                        c = "0603070205040801"
                    End If
                Case 3
                    If glPlayoff.SplitBracket = False Then
                        s = 49 : e = 56
                        c = "0603070205040801"
                    Else
                        s = 49 + (k - 1) * 4 : e = s + 3
                        c = "03020401"
                    End If
                Case 4
                    If glPlayoff.SplitBracket = False Then
                        s = 57 : e = 60
                        c = "03020401"
                    Else
                        s = 57 + (k - 1) * 2 : e = s + 1
                        c = "0201"
                    End If
                Case 5
                    s = 61 : e = 62
                    c = "0201"
            End Select
            tc = 0
            ' Takes each filled slot's team and seed and marks the slot -1. Empty slots (0) are
            ' left as they are and are not refilled below.
            For i = s To e
                If glPlayoff.POTeams(i) > 0 Then
                    tc = tc + 1
                    t(tc) = glPlayoff.POTeams(i)
                    r(tc) = glPlayoff.Seed(glPlayoff.POTeams(i))
                    glPlayoff.POTeams(i) = -1
                End If
            Next i
            Do                 'sort in order of seed
                work = True
                For i = 1 To tc - 1
                    If r(i) > r(i + 1) Then
                        j = r(i) : r(i) = r(i + 1) : r(i + 1) = j
                        j = t(i) : t(i) = t(i + 1) : t(i + 1) = j
                        work = False
                    End If
                Next i
            Loop Until work = True
            temp = False
            ' temp starts False, so the first marked slot takes the highest seed number. With
            ' seeds 1-4 in slots 57-60, slot 57 gets 4, 58 gets 1, 59 gets 3 and 60 gets 2, so the
            ' pairs are 4 vs 1 and 3 vs 2.
            For i = s To e

                If glPlayoff.POTeams(i) < 0 Then
                    If temp Then 'want to alternate picking highest seed and lowest seed
                        For j = 1 To tc
                            If t(j) > 0 Then
                                glPlayoff.POTeams(i) = t(j)
                                t(j) = 0
                                Exit For
                            End If
                        Next j
                    Else
                        For j = tc To 1 Step -1
                            If t(j) > 0 Then
                                glPlayoff.POTeams(i) = t(j)
                                t(j) = 0
                                Exit For
                            End If
                        Next j
                    End If
                    temp = Not (temp) 'toggle
                End If
            Next i
        Next k
    End Sub
    ''' <summary>
    ''' Appends the next round's series after the last scheduled entry. Every series starts on the
    ''' same date, so the series in a round run side by side.
    ''' </summary>
    Public Sub AddToPlayoffSchedule()
        Dim r As Integer, r0 As Integer, r1 As Integer, t0 As Integer, t1 As Integer, mdday As Integer, mmonth As Integer, myear As Integer, i As Integer, j As Integer, cg As Integer, mstring As Integer
        r = glScheduleDB(glScheduleDB.Count - 1).Round + 1
        glData.Day = glScheduleDB(glScheduleDB.Count - 1).Day
        glData.Month = glScheduleDB(glScheduleDB.Count - 1).Month
        glData.Year = glScheduleDB(glScheduleDB.Count - 1).Year
        ' The round starts the day after the last scheduled game, plus RestDays for the new round;
        ' DatePlus advances the date held in glData.
        DatePlus()
        For i = 1 To glPlayoff.RestDays(r)
            DatePlus()
        Next i
        mdday = glData.Day
        mmonth = glData.Month
        myear = glData.Year
        Select Case r
            Case 2
                r0 = 33 : r1 = 48
            Case 3
                r0 = 49 : r1 = 56
            Case 4
                r0 = 57 : r1 = 60
            Case 5
                r0 = 61 : r1 = 62
        End Select
        ' Adjacent slots pair up, and a pair with an empty slot gets no games.
        For i = r0 To r1 Step 2
            t0 = glPlayoff.POTeams(i)
            t1 = glPlayoff.POTeams(i + 1)
            If t0 > 0 And t1 > 0 Then
                glData.Day = mdday
                glData.Month = mmonth
                glData.Year = myear
                ' The game pattern index is half of (first slot + 1), rounded down: slots 33-34
                ' use 17 and slots 61-62 use 31.
                mstring = Math.Floor((i + 1) / 2)
                cg = 0
                'add games
                For j = 1 To Len(Trim(glPlayoff.GameString(mstring)))
                    ' Letters are read without regard to case. "h" adds a game with the first
                    ' slot's team in Team(0), "a" adds one with the second slot's team there, and
                    ' "-" is a day off; any other character adds no game and no day. Game_No
                    ' numbers the games within the series from 1.
                    Select Case LCase(Mid(glPlayoff.GameString(mstring), j, 1))
                        Case "h"
                            cg = cg + 1
                            glScheduleDB.Add(New c_ScheduleDB)
                            With glScheduleDB(glScheduleDB.Count - 1)
                                .Team(0) = t0
                                .Team(1) = t1
                                .Day = glData.Day
                                .Month = glData.Month
                                .Year = glData.Year
                                .Game_No = cg
                                .Round = r
                            End With
                            DatePlus()
                        Case "a"
                            cg = cg + 1
                            glScheduleDB.Add(New c_ScheduleDB)
                            With glScheduleDB(glScheduleDB.Count - 1)
                                .Team(0) = t1
                                .Team(1) = t0
                                .Day = glData.Day
                                .Month = glData.Month
                                .Year = glData.Year
                                .Game_No = cg
                                .Round = r
                            End With
                            DatePlus()
                        Case "-"
                            DatePlus()
                    End Select
                Next j
            End If
        Next i
    End Sub
End Module
