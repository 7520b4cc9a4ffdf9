''' <summary>
''' Records the result of the current game (glGA at glData.RTSGame) in both teams' standings and
''' then re-ranks each team's division. ArchiveStandings updates glStandingsDB and also stores a
''' per-game snapshot in glTGBDB. ArchiveStandings_C updates glStandingsDB_C only. Each path calls
''' its own sort, which orders a division by winning percentage and then derives position, games
''' behind, elimination number and tie markers for every team in it. Team(0) and Team(1) are the two
''' sides of the game, with Team(1) booked as home.
''' </summary>
Module Archive_Standings
    Sub ArchiveStandings()

        ' wTeam is 1 when Team(0) wins and 2 when Team(1) wins. It stays 0 on an equal score,
        ' which selects the tie branch below.
        Dim wTeam As Integer

        If glGA(glData.RTSGame).Team(0).Score < glGA(glData.RTSGame).Team(1).Score Then
            wTeam = 2
        ElseIf glGA(glData.RTSGame).Team(0).Score > glGA(glData.RTSGame).Team(1).Score Then
            wTeam = 1
        End If

        For i = 0 To 1
            ' The record is read into a local, changed, and written back after PCT. SortDiv reads
            ' glStandingsDB, so the write-back has to come before that call.
            Dim tStandings As c_StandingsDB = glStandingsDB(glGA(glData.RTSGame).Team(i).id)
            With tStandings
                ' i + 1 maps the 0-based loop index onto wTeam's 1-based numbering.
                If i + 1 = wTeam Then
                    .W += 1
                    ' Neutral-site games count only in the overall totals, not in the home or road
                    ' splits.
                    If Not glScheduleDB(glGA(glData.RTSGame).id).Neutral Then
                        If i = 1 Then
                            .HW += 1
                        Else
                            .RW += 1
                        End If
                    End If
                    ' Streak is positive for consecutive wins, negative for consecutive losses and
                    ' 0 after a tie, so a win after losses restarts it at 1.
                    If .Streak > 0 Then .Streak += 1 Else .Streak = 1
                    ' L10 keeps the last ten results, newest first. The string is shifted right by
                    ' one and cut to ten characters, then its first character is set to 1 for a
                    ' win, 0 for a loss or 2 for a tie. For example, "1102000000" followed by a
                    ' loss becomes "0110200000".
                    .L10 = " " & Left(.L10, 9)
                    Mid(.L10, 1, 1) = "1"
                ElseIf wTeam <> 0 Then
                    .l += 1
                    If Not glScheduleDB(glGA(glData.RTSGame).id).Neutral Then
                        If i = 1 Then
                            .HL += 1
                        Else
                            .RL += 1
                        End If
                    End If
                    If .Streak < 0 Then .Streak -= 1 Else .Streak = -1
                    .L10 = " " & Left(.L10, 9)
                    Mid(.L10, 1, 1) = "0"
                Else
                    ' This branch is reached only when wTeam is 0, meaning the scores were equal.
                    .t += 1
                    If Not glScheduleDB(glGA(glData.RTSGame).id).Neutral Then
                        If i = 1 Then
                            .HT += 1
                        Else
                            .RT += 1
                        End If
                    End If
                    .Streak = 0
                    .L10 = " " & Left(.L10, 9)
                    Mid(.L10, 1, 1) = "2"
                End If
                ' Ties count as half a win, so a 6-3-1 record gives (6 + 0.5) / 10 = 0.65. The
                ' guard avoids dividing by zero.
                If .W + .l + .t > 0 Then .PCT = (.W + .t / 2) / (.W + .l + .t)

                glStandingsDB(glGA(glData.RTSGame).Team(i).id) = tStandings

                ' The division is re-ranked for each side in turn, so team 0's division is ranked
                ' before team 1's result is counted.
                Call SortDiv(glTeamsDB(glGA(glData.RTSGame).Team(i).id).Div)

                ' Games(0) holds the number of scheduled games and Games(1..n) holds their ids.
                ' The snapshot goes into the slot d that matches this game, and only the first
                ' match is used.
                For d As Integer = 1 To glTeamGamesDB(glGA(glData.RTSGame).Team(i).id).Games(0)
                    'Store Team Profile Data at End of Game
                    If glGA(glData.RTSGame).id = glTeamGamesDB(glGA(glData.RTSGame).Team(i).id).Games(d) Then
                        glTGBDB(glGA(glData.RTSGame).Team(i).id).Data(0, d) = glStandingsDB(glGA(glData.RTSGame).Team(i).id).DivPos
                        glTGBDB(glGA(glData.RTSGame).Team(i).id).Data(1, d) = glStandingsDB(glGA(glData.RTSGame).Team(i).id).GB
                        glTGBDB(glGA(glData.RTSGame).Team(i).id).Data(2, d) = glStandingsDB(glGA(glData.RTSGame).Team(i).id).DivTie
                        ' Columns 3 and 4 hold the starting pitchers of Team(0) and Team(1), and
                        ' both teams' rows get the same pair.
                        glTGBDB(glGA(glData.RTSGame).Team(i).id).Data(3, d) = fGetStartingP(0)
                        glTGBDB(glGA(glData.RTSGame).Team(i).id).Data(4, d) = fGetStartingP(1)
                        glTGBDB(glGA(glData.RTSGame).Team(i).id).Data(5, d) = glStandingsDB(glGA(glData.RTSGame).Team(i).id).Streak
                        ' For a team with GB 0, the column holds GBAhead instead. SortDiv sets
                        ' this to minus the second team's GB, so a leader ahead by 3 games stores
                        ' -3.
                        If glStandingsDB(glGA(glData.RTSGame).Team(i).id).GB = 0 Then glTGBDB(glGA(glData.RTSGame).Team(i).id).Data(1, d) = glStandingsDB(glGA(glData.RTSGame).Team(i).id).GBAhead
                        Exit For
                    End If
                Next d
            End With
        Next i
    End Sub
    ''' <summary>
    ''' Takes the id from the side's first PitchStats entry, uses it as an index into PitchRosterID
    ''' to reach the glPitchersDB record, and returns that pitcher's UID. sT is the game side, 0 or
    ''' 1.
    ''' </summary>
    Function fGetStartingP(sT As Integer) As Integer
        Dim p As Integer

        p = glGA(glData.RTSGame).Team(sT).PitchStats(1).id

        fGetStartingP = glPitchersDB(glGA(glData.RTSGame).Team(sT).PitchRosterID(p)).UID
    End Function
    ''' <summary>
    ''' Ranks every team whose Div equals sDiv and writes DivPos, GB, GBAhead, Elim and DivTie into
    ''' glStandingsDB. Teams are scanned from index 1, so index 0 is never part of a division.
    ''' </summary>
    Sub SortDiv(sDiv)

        Dim T_ids() As Integer
        Dim Gmax As Integer = 0
        Dim Tc As Integer
        Dim sorted As Boolean
        Dim it As Boolean
        Dim T1 As Integer

        ' gMax is the largest scheduled-game count of any team, and it serves as the season length
        ' for elimination numbers.
        For t = 1 To glTeamsDB.Count - 1
            If glTeamGamesDB(t).Games(0) > gMax Then gMax = glTeamGamesDB(t).Games(0)
        Next t

        ' T_ids is 1-based with slot 0 unused, and Tc is the number of teams in the division.
        ReDim T_ids(0)
        Tc = 0

        For t = 1 To glTeamsDB.Count - 1
            If glTeamsDB(t).Div = sDiv Then
                Tc = Tc + 1
                ReDim Preserve T_ids(Tc)
                T_ids(Tc) = t
            End If
        Next t

        sorted = False

        ' A bubble sort repeats passes until one makes no swap. Higher PCT goes first, and on
        ' equal PCT the team with fewer losses goes first. With Tc of 0 or 1, the first pass ends
        ' it.
        Do Until sorted
            sorted = True
            For i = 1 To Tc - 1
                it = False
                If glStandingsDB(T_ids(i)).PCT < glStandingsDB(T_ids(i + 1)).PCT Then it = True
                If glStandingsDB(T_ids(i)).PCT = glStandingsDB(T_ids(i + 1)).PCT Then
                    If glStandingsDB(T_ids(i)).l > glStandingsDB(T_ids(i + 1)).l Then it = True
                End If
                If it Then
                    sorted = False
                    T1 = T_ids(i)
                    T_ids(i) = T_ids(i + 1)
                    T_ids(i + 1) = T1
                End If
            Next i
        Loop

        'Assign Division Position and determine GB
        Dim TWLmax = -50
        ' TWLmax is the best wins-minus-losses in the division, starting from -50 as a floor. It
        ' is not taken from the first-ranked team, so a leader by PCT with fewer games played can
        ' show a nonzero GB: a 3-1 team ranked above a 10-5 team gets (5 - 2) / 2 = 1.5.
        For p = 1 To Tc
            TWLmax = Math.Max(TWLmax, glStandingsDB(T_ids(p)).W - glStandingsDB(T_ids(p)).l)
        Next p

        Dim T_w As Integer = 0
        Dim T_l As Integer = 0
        For p = 1 To Tc
            With glStandingsDB(T_ids(p))
                .DivPos = p
                If p = 1 Then
                    T_w = .W
                    T_l = .l
                    ' If the best record is 10-4 (difference 6), an 8-6 team (difference 2) is (6
                    ' - 2) / 2 = 2 games back.
                    .GB = (TWLmax - (.W - .l)) / 2
                    .GBAhead = 0
                    .Elim = 0
                Else
                    .GB = (TWLmax - (.W - .l)) / 2
                    .GBAhead = 0
                    ' When the second team is processed, the leader's GBAhead becomes minus that
                    ' GB. With a single team it stays 0.
                    If p = 2 Then glStandingsDB(T_ids(1)).GBAhead = -.GB
                    ' The elimination number uses the leader's wins captured on the first pass.
                    ' With 162 games, a leader at 90 wins and a team at 60 losses, it is 163 - 150
                    ' = 13.
                    .Elim = (gMax + 1) - (.l + T_w)
                End If
            End With
        Next p

        If Tc > 1 Then
            ' When the top two share a PCT, the leader takes the second team's elimination number
            ' instead of 0.
            If glStandingsDB(T_ids(1)).PCT = glStandingsDB(T_ids(2)).PCT Then
                glStandingsDB(T_ids(1)).Elim = glStandingsDB(T_ids(2)).Elim
            End If
        End If

        ' DivTie counts the tied teams ranked above this one. If there are none but some other
        ' team shares the PCT, it is -1, marking the top of a tie group; otherwise it is 0. Three
        ' teams tied in positions 2 to 4 get -1, 1 and 2.
        For p = 1 To Tc
            With glStandingsDB(T_ids(p))
                .DivTie = 0
                For t = 1 To Tc
                    'What teams are we at a tie breaker position next best with their opposing record?
                    If T_ids(t) <> T_ids(p) Then
                        If glStandingsDB(T_ids(t)).DivPos < .DivPos Then
                            If glStandingsDB(T_ids(t)).PCT = .PCT Then
                                .DivTie = .DivTie + 1
                            End If
                        End If
                    End If
                Next t
                'if no ties above us, what tie locations are we at?
                If .DivTie = 0 Then
                    For t = 1 To Tc
                        If T_ids(t) <> T_ids(p) Then
                            If glStandingsDB(T_ids(t)).PCT = .PCT Then
                                .DivTie = -1
                            End If
                        End If
                    Next t
                End If
            End With 'glStandingDB
        Next p
    End Sub

    '******** COMPACT DATABASE CALLS *******
    Sub ArchiveStandings_C()

        ' Handles the result the same way as ArchiveStandings, but against glStandingsDB_C. The
        ' record is edited directly through With, with no local copy and no glTGBDB snapshot.
        Dim wTeam As Integer

        If glGA(glData.RTSGame).Team(0).Score < glGA(glData.RTSGame).Team(1).Score Then
            wTeam = 2
        ElseIf glGA(glData.RTSGame).Team(0).Score > glGA(glData.RTSGame).Team(1).Score Then
            wTeam = 1
        End If

        For i = 0 To 1
            With glStandingsDB_C(glGA(glData.RTSGame).Team(i).id)
                If i + 1 = wTeam Then
                    .W += 1
                    If Not glScheduleDB(glGA(glData.RTSGame).id).Neutral Then
                        ' Team(1) counts as home here.
                        If i = 1 Then
                            .HW += 1
                        Else
                            .RW += 1
                        End If
                    End If
                    If .Streak > 0 Then .Streak += 1 Else .Streak = 1
                    .L10 = " " & Left(.L10, 9)
                    Mid(.L10, 1, 1) = "1"
                ElseIf wTeam <> 0 Then
                    .l += 1
                    If Not glScheduleDB(glGA(glData.RTSGame).id).Neutral Then
                        If i = 1 Then
                            .HL += 1
                        Else
                            .RL += 1
                        End If
                    End If
                    If .Streak < 0 Then .Streak -= 1 Else .Streak = -1
                    .L10 = " " & Left(.L10, 9)
                    Mid(.L10, 1, 1) = "0"
                Else
                    .t += 1
                    If Not glScheduleDB(glGA(glData.RTSGame).id).Neutral Then
                        If i = 1 Then
                            .HT += 1
                        Else
                            .RT += 1
                        End If
                    End If
                    .Streak = 0
                    .L10 = " " & Left(.L10, 9)
                    Mid(.L10, 1, 1) = "2"
                End If
                If .W + .l + .t > 0 Then .PCT = (.W + .t / 2) / (.W + .l + .t)
                ' Sorting happens inside the With, after this team's PCT is set, so team 0's
                ' division is again ranked before team 1 is updated.
                Call SortDiv_C(glTeamsDB(glGA(glData.RTSGame).Team(i).id).Div)
            End With 'StandingsDB_C
        Next i
    End Sub
    ''' <summary>
    ''' Applies the same ordering, GB, Elim and DivTie rules as SortDiv to glStandingsDB_C. Division
    ''' membership and game counts still come from glTeamsDB and glTeamGamesDB.
    ''' </summary>
    Sub SortDiv_C(sDiv)

        Dim gMax As Integer = 0
        Dim T_ids() As Integer
        Dim Tc As Integer
        Dim sorted As Boolean
        Dim it As Boolean
        Dim T1 As Integer
        Dim TWLmax As Integer
        Dim T_w As Integer
        Dim T_l As Integer

        For i = 1 To glTeamsDB.Count - 1
            If glTeamGamesDB(i).Games(0) > gMax Then gMax = glTeamGamesDB(i).Games(0)
        Next

        ReDim T_ids(0)
        Tc = 0

        For i = 1 To glTeamsDB.Count - 1
            If glTeamsDB(i).Div = sDiv Then
                Tc = Tc + 1
                ReDim Preserve T_ids(Tc)
                T_ids(Tc) = i
            End If
        Next

        sorted = False

        Do Until sorted
            sorted = True
            For i = 1 To Tc - 1
                it = False
                If glStandingsDB_C(T_ids(i)).PCT < glStandingsDB_C(T_ids(i + 1)).PCT Then it = True
                If glStandingsDB_C(T_ids(i)).PCT = glStandingsDB_C(T_ids(i + 1)).PCT Then
                    If glStandingsDB_C(T_ids(i)).l > glStandingsDB_C(T_ids(i + 1)).l Then it = True
                End If
                If it Then
                    sorted = False
                    T1 = T_ids(i)
                    T_ids(i) = T_ids(i + 1)
                    T_ids(i + 1) = T1
                End If
            Next
        Loop

        'Assign Division Position and determine GB
        TWLmax = -50
        For p = 1 To Tc
            TWLmax = Math.Max(TWLmax, glStandingsDB_C(T_ids(p)).W - glStandingsDB_C(T_ids(p)).l)
        Next

        T_w = 0
        T_l = 0
        For p = 1 To Tc
            glStandingsDB_C(T_ids(p)).DivPos = p
            If p = 1 Then
                T_w = glStandingsDB_C(T_ids(p)).W
                T_l = glStandingsDB_C(T_ids(p)).l
                glStandingsDB_C(T_ids(p)).GB = (TWLmax - (glStandingsDB_C(T_ids(p)).W - glStandingsDB_C(T_ids(p)).l)) / 2
                glStandingsDB_C(T_ids(p)).GBAhead = 0
                glStandingsDB_C(T_ids(p)).Elim = 0
            Else
                glStandingsDB_C(T_ids(p)).GB = (TWLmax - (glStandingsDB_C(T_ids(p)).W - glStandingsDB_C(T_ids(p)).l)) / 2
                glStandingsDB_C(T_ids(p)).GBAhead = 0
                If p = 2 Then glStandingsDB_C(T_ids(1)).GBAhead = -glStandingsDB_C(T_ids(p)).GB
                ' T_w holds the first-ranked team's wins, captured when p was 1.
                glStandingsDB_C(T_ids(p)).Elim = gMax + 1 - (glStandingsDB_C(T_ids(p)).l + T_w)
            End If
        Next

        If Tc > 1 Then
            If glStandingsDB_C(T_ids(1)).PCT = glStandingsDB_C(T_ids(2)).PCT Then
                glStandingsDB_C(T_ids(1)).Elim = glStandingsDB_C(T_ids(2)).Elim
            End If
        End If

        ' This pass runs after every DivPos is assigned, because the tie count compares positions.
        For p = 1 To Tc
            glStandingsDB_C(T_ids(p)).DivTie = 0
            For t = 1 To Tc
                'What teams are we at a tie breaker position next best with their opposing record?
                If T_ids(t) <> T_ids(p) Then
                    If glStandingsDB_C(T_ids(t)).DivPos < glStandingsDB_C(T_ids(p)).DivPos Then
                        If glStandingsDB_C(T_ids(t)).PCT = glStandingsDB_C(T_ids(p)).PCT Then
                            glStandingsDB_C(T_ids(p)).DivTie = glStandingsDB_C(T_ids(p)).DivTie + 1
                        End If
                    End If
                End If
            Next t
            'if no ties above us, what tie locations are we at?
            If glStandingsDB_C(T_ids(p)).DivTie = 0 Then
                For t = 1 To Tc
                    If T_ids(t) <> T_ids(p) Then
                        If glStandingsDB_C(T_ids(t)).PCT = glStandingsDB_C(T_ids(p)).PCT Then
                            glStandingsDB_C(T_ids(p)).DivTie = -1
                        End If
                    End If
                Next t
            End If
        Next p

    End Sub

End Module
