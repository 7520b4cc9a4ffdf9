''' <summary>
''' Builds the split-statistics tables behind the batting, pitching and fielding reports, then
''' orders them and looks up report layouts. GetBatStats, GetPitchStats and GetFieldStats each clear
''' the shared glSplitStats list and keep row 0 as a total row. They add one row per player or team
''' that passes the glRep filters, taking figures from precomputed split tables when they can and
''' from the per-game logs otherwise, then fill derived rates and reference columns from 51 upward.
''' In team mode they call GetTeamReportGames, which counts filtered schedule games into the module
''' array mTeamGames that the games columns read. The Sort routines rank the rows already built in
''' glSplitStats into glSplitStatsSort by the column number in glRep.Sort, so they must run after
''' the matching Get routine. GetReport and GetStats read header, format and stat-list strings for
''' the chosen report from XML files under glPath.
''' </summary>
Module Display_Stats_Calculate
    ''' <summary>
    ''' Per-team count of schedule games that pass the current filters, indexed by team number;
    ''' filled by GetTeamReportGames and read for the games columns of team rows.
    ''' </summary>
    Dim mTeamGames() As Integer

    ''' <summary>
    ''' Recounts mTeamGames for each team by walking that team's scheduled games and applying the
    ''' month, park, for-team and against-team filters of glRep; the weekly and batting-position
    ''' filters are not applied here. Index 0 stays at zero because the team loop starts at 1.
    ''' </summary>
    Public Sub GetTeamReportGames()

        ' ReDim without Preserve discards the previous counts, so each call starts every team at
        ' zero.
        ReDim mTeamGames(glTeamsDB.Count - 1)
        For Team As Integer = 1 To glTeamsDB.Count - 1
            ' Games(0) holds how many schedule entries the team has; Games(1) through Games(count)
            ' hold their indexes into glScheduleDB.
            Dim Games As Integer = glTeamGamesDB(Team).Games(0)

            For g As Integer = 1 To Games
                Dim gm_index As Integer = glTeamGamesDB(Team).Games(g)
                Dim sc As c_ScheduleDB = glScheduleDB(gm_index)

                Dim bGoodGame As Boolean = True

                'Filter by Month
                Dim mt As Integer = glRep.Month
                ' glRep.Month is a 1-based position within the season, so it is shifted by the
                ' month of the first scheduled game: a season starting in month 4 with Month = 2
                ' selects month 5. Zero means no month filter.
                If mt > 0 Then
                    mt += (glScheduleDB(1).Month - 1)
                    ' Comparison operators chain left to right, so this reads as (mt = sc.Month) =
                    ' False and rejects games from any other month.
                    If mt = sc.Month = False Then bGoodGame = False
                End If

                If bGoodGame Then

                    'Vieing Team
                    Dim vTeam As Integer = sc.Team(0)
                    ' Whichever side of the game is not the counted team is the opponent used by
                    ' the against filter.
                    If sc.Team(0) = Team Then vTeam = sc.Team(1)

                    'Conferences of both teams
                    Dim tConf As Integer = glTeamsDB(Team).Conf
                    Dim vConf As Integer = glTeamsDB(vTeam).Conf

                    'Ballpark?
                    Dim park As Integer = sc.GamePark
                    ' A GamePark of 0 means the game is played in the park of Team(1), the side
                    ' treated as home.
                    If park = 0 Then park = glTeamsDB(sc.Team(1)).Park
                    If glRep.Park > 0 Then
                        If park = glRep.Park = False Then bGoodGame = False
                    End If

                    If bGoodGame = True Then

                        ' TeamF encodes three choices: 0 for all teams, 1 to glConfDB.Count - 1
                        ' for a conference number, and anything higher for a single team offset by
                        ' glConfDB.Count - 1. With glConfDB.Count = 3, TeamF = 2 keeps conference
                        ' 2 while TeamF = 5 keeps team 3.
                        Select Case glRep.TeamF
                            'All Teams
                            Case 0
                            'Team Conference
                            Case Is <= glConfDB.Count - 1
                                If tConf <> glRep.TeamF Then bGoodGame = False
                                'Specific Teams
                            Case Else
                                If Team <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                        End Select

                        If bGoodGame Then

                            'Against Team Games
                            Select Case glRep.TeamA
                                'All Teams
                                Case 0
                                'Team Conference
                                Case Is <= glConfDB.Count - 1
                                    ' TeamA uses the same encoding as TeamF but is tested against
                                    ' the opponent's conference or team number.
                                    If vConf <> glRep.TeamA Then bGoodGame = False
                                    'Specific Teams
                                Case Else
                                    If vTeam <> glRep.TeamA - (glConfDB.Count - 1) Then bGoodGame = False
                            End Select

                            If bGoodGame Then
                                ' Only a game that survived every filter is counted for this team.
                                mTeamGames(Team) += 1
                            End If

                        End If

                    End If

                End If

            Next g

        Next Team

    End Sub

    ''' <summary>
    ''' Fills glSplitStats with batting rows. When a left/right split is requested, or no filter
    ''' checked by fFullSplit is set, it sums precomputed split tables indexed by stat, LR and
    ''' TeamA; otherwise it rebuilds totals from the batting log glLogB, counting each accepted log
    ''' row as one game. Afterwards every row, including total row 0, gets its rates, reference
    ''' stats in columns 51 to 75 and games in column 76.
    ''' </summary>
    Public Sub GetBatStats()
        ' gTeam(g, side) starts as the team number on that side of game g; in team mode the log
        ' branch zeroes an entry once that team-game has been counted, so a game adds to the games
        ' column once however many log rows it has. Outside team mode it stays zero and is not
        ' consulted.
        Dim gTeam(glScheduleDB.Count - 1, 1) As Integer
        If glRep.Team Then
            For g As Integer = 1 To glScheduleDB.Count - 1
                gTeam(g, 0) = glScheduleDB(g).Team(0)
                gTeam(g, 1) = glScheduleDB(g).Team(1)
            Next g
        End If

        'RESET & CLEAR STATS ARRAY
        glSplitStats.Clear()
        ' Row 0 is the total for the selection and every accepted row is also added into it.
        ' Because row 0 is taken, a value of 0 in uid() can mean that no row exists yet.
        glSplitStats.Add(New Def_Collections.c_Stats1_COL(91))

        'VARIABLES AND ARRAYS
        Dim uid(glUIDDB.Count - 1) As Integer

        'ONLY HITTERS
        If glRep.LR > 0 Or fFullSplit() Then

            ' This branch reads glTStatsB or glPTStatsB directly and applies only the TeamF filter
            ' itself; LR and TeamA are used as indexes into the precomputed tables.
            If glRep.Team Then 'TEAMS

                For t1 As Integer = 1 To glTeamsDB.Count - 1
                    Dim t As Integer = t1
                    Dim conf As Integer = glTeamsDB(t).Conf
                    Dim bGoodGame As Boolean = True

                    'LEAGUE
                    Select Case glRep.TeamF
                        'All Teams
                        Case 0
                        'Team Conference
                        Case Is <= glConfDB.Count - 1
                            If conf <> glRep.TeamF Then bGoodGame = False
                            'Specific Teams
                        Case Else
                            If t <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                    End Select

                    If bGoodGame Then
                        ' uid maps a team number here, and a player UID below, to its row in
                        ' glSplitStats, creating the row on first sight and storing the key in
                        ' Data(1).
                        Dim r As Integer = uid(t)
                        If r = 0 Then
                            glSplitStats.Add(New Def_Collections.c_Stats1_COL(91))
                            r = glSplitStats.Count - 1
                            glSplitStats(r).Data(1) = t
                            uid(t) = r
                        End If
                        ' Teams copy columns 3 to 40, a wider range than the 3 to 35 used for
                        ' batters, and each value goes both to the team row and to the total row.
                        For n As Integer = 3 To 40
                            glSplitStats(r).Data(n) += glTStatsB(t1).Data(n, glRep.LR, glRep.TeamA)
                            glSplitStats(0).Data(n) += glTStatsB(t1).Data(n, glRep.LR, glRep.TeamA)
                        Next n

                    End If
                Next t1

            Else 'BATTERS

                For b As Integer = 1 To glPTStatsB.Count - 1

                    'GET UID POSITION
                    Dim UIDB As Integer = 0
                    Dim TieF As Integer = 0

                    ' Each precomputed entry carries its player UID in Data(1, 0, 0) and its team
                    ' in Data(2, 0, 0); a player with several teams has several entries that merge
                    ' into one row by UID.
                    UIDB = glPTStatsB(b).Data(1, 0, 0)
                    TieF = glPTStatsB(b).Data(2, 0, 0)

                    If UIDB = 0 Then UIDB = UIDB

                    Dim bGoodGame As Boolean = True

                    'LEAGUE
                    Select Case glRep.TeamF
                        'All Teams
                        Case 0
                        'Team Conference
                        Case Is <= glConfDB.Count - 1
                            If glTeamsDB(TieF).Conf <> glRep.TeamF Then bGoodGame = False
                            'Specific Teams
                        Case Else
                            If TieF <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                    End Select

                    If bGoodGame Then
                        ' Reusing the row for a repeated UID accumulates a player's stints with
                        ' different teams into one line.
                        Dim r As Integer = uid(UIDB)
                        If r = 0 Then
                            glSplitStats.Add(New Def_Collections.c_Stats1_COL(91))
                            r = glSplitStats.Count - 1
                            glSplitStats(r).Data(1) = UIDB
                            uid(UIDB) = r
                        End If

                        'TEAM LIST
                        For tt As Integer = 36 To 40
                            ' Columns 36 to 40 hold up to five distinct team numbers for the row
                            ' in first-seen order; a team already listed stops the scan and a
                            ' sixth team is not recorded.
                            If glSplitStats(r).Data(tt) = TieF Then
                                Exit For
                            ElseIf glSplitStats(r).Data(tt) = 0 Then
                                glSplitStats(r).Data(tt) = TieF
                                Exit For
                            End If
                        Next tt

                        'CATEGORY
                        For n As Integer = 3 To 35
                            ' LR and TeamA choose the split slice, so with both at 0 this adds the
                            ' unsplit totals.
                            glSplitStats(r).Data(n) += glPTStatsB(b).Data(n, glRep.LR, glRep.TeamA)
                            glSplitStats(0).Data(n) += glPTStatsB(b).Data(n, glRep.LR, glRep.TeamA)
                        Next n

                    End If

                Next b

            End If

        Else 'BOTH HITTERS and PITCHERS

            ' Log path, reached when LR is 0 and at least one filter checked by fFullSplit is set;
            ' each glLogB row is tested against all of the filters.
            For b As Integer = 1 To glLogB.Count - 1

                ' In team mode this UID is replaced by the batting team's number once the game is
                ' known.
                Dim UIDB As Integer = glLogB(b).Data(C_LOG.BatID)

                Dim bGoodGame As Boolean = True

                With glLogB(b)

                    'IF REVERSED, THEN ONLY RUNS ALLOWED
                    If .Data(C_LOG.PitchReversed) = 0 And .Data(C_LOG.PAB) = 0 Then bGoodGame = False

                    ' Only rows with PitchReversed or PAB set reach the schedule-based filters.
                    If bGoodGame Then

                        'Filter by Month
                        Dim mt As Integer = glRep.Month
                        If mt > 0 Then
                            ' Same 1-based month offset as in GetTeamReportGames.
                            mt += (glScheduleDB(1).Month - 1)
                            If mt <> glScheduleDB(.Data(C_LOG.Sched)).Month Then bGoodGame = False
                        End If

                        'Filter by Month Week, if requested
                        If glRep.Weekly Then
                            ' glWeek.Dates holds the start month and day in column 0 and the end
                            ' month and day in column 1; a game is kept when its month and day
                            ' fall inside that range, inclusive. For a week from 5/28 to 6/3, a
                            ' game on 6/4 fails the last test and one on 5/27 fails the second.
                            If glScheduleDB(.Data(C_LOG.Sched)).Month < glWeek.Dates(0, 0) Then bGoodGame = False
                            If glScheduleDB(.Data(C_LOG.Sched)).Month = glWeek.Dates(0, 0) Then If glScheduleDB(.Data(C_LOG.Sched)).Day < glWeek.Dates(1, 0) Then bGoodGame = False
                            If glScheduleDB(.Data(C_LOG.Sched)).Month > glWeek.Dates(0, 1) Then bGoodGame = False
                            If glScheduleDB(.Data(C_LOG.Sched)).Month = glWeek.Dates(0, 1) Then If glScheduleDB(.Data(C_LOG.Sched)).Day > glWeek.Dates(1, 1) Then bGoodGame = False
                        End If

                        If bGoodGame Then

                            'Batter team
                            Dim bTeam As Integer = glScheduleDB(.Data(C_LOG.Sched)).Team(.Data(C_LOG.Home))
                            ' Home is 0 or 1 and selects the schedule side the batter was on; the
                            ' opponent is the other side, Team(1 - Home).
                            If glRep.Team Then UIDB = bTeam

                            'Batting Team conference
                            Dim bConf As Integer = glTeamsDB(bTeam).Conf

                            'Vieing Team
                            Dim vTeam As Integer = glScheduleDB(.Data(C_LOG.Sched)).Team(1 - .Data(C_LOG.Home))

                            'Conference of the vieing player's team
                            Dim vConf As Integer = glTeamsDB(vTeam).Conf

                            'Ballpark?
                            Dim park As Integer = glScheduleDB(.Data(C_LOG.Sched)).GamePark
                            ' The default park is that of Team(1), the same rule
                            ' GetTeamReportGames uses, so game counts and stats agree on the park.
                            If park = 0 Then
                                park = glTeamsDB(glScheduleDB(.Data(C_LOG.Sched)).Team(1)).Park
                            End If
                            If glRep.Park > 0 Then
                                If park = glRep.Park = False Then bGoodGame = False
                            End If

                            If bGoodGame Then

                                'LEAGUE
                                Select Case glRep.TeamF
                                    'All Teams
                                    Case 0
                                    'Team Conference
                                    Case Is <= glConfDB.Count - 1
                                        If bConf <> glRep.TeamF Then bGoodGame = False
                                        'Specific Teams
                                    Case Else
                                        If bTeam <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                                End Select

                                If bGoodGame Then

                                    'AGAINST
                                    Select Case glRep.TeamA
                                        'All Teams
                                        Case 0
                                        'Team Conference
                                        Case Is <= glConfDB.Count - 1
                                            If vConf <> glRep.TeamA Then bGoodGame = False
                                            'Specific Teams
                                        Case Else
                                            If vTeam <> glRep.TeamA - (glConfDB.Count - 1) Then bGoodGame = False
                                    End Select

                                    If bGoodGame Then
                                        'And/Or Batting Position?
                                        If glRep.BatPos > 0 Then
                                            ' The BatPos filter compares the lineup slot recorded
                                            ' in the log row; 0 means any slot.
                                            If .Data(C_LOG.BatPos) = glRep.BatPos = False Then bGoodGame = False
                                        End If
                                        If bGoodGame Then
                                            ' The key is the player UID, or the team number in
                                            ' team mode, so all of a team's batters fold into one
                                            ' row.
                                            Dim UIDPos As Integer = uid(UIDB)
                                            If UIDPos = 0 Then
                                                glSplitStats.Add(New Def_Collections.c_Stats1_COL(91))
                                                UIDPos = glSplitStats.Count - 1
                                                glSplitStats(UIDPos).Data(1) = UIDB
                                                uid(UIDB) = UIDPos
                                            End If


                                            'TEAM
                                            For tt As Integer = 36 To 40
                                                If glSplitStats(UIDPos).Data(tt) = bTeam Then
                                                    Exit For
                                                ElseIf glSplitStats(UIDPos).Data(tt) = 0 Then
                                                    glSplitStats(UIDPos).Data(tt) = bTeam
                                                    Exit For
                                                End If
                                            Next tt


                                            'GAMES
                                            If glRep.Team = False Then
                                                ' For a player each accepted log row is one game,
                                                ' counted in both Data(3) and Data(0).
                                                glSplitStats(UIDPos).Data(3) += 1
                                                glSplitStats(UIDPos).Data(0) += 1
                                            Else
                                                'TEAMS
                                                If gTeam(.Data(C_LOG.Sched), .Data(C_LOG.Home)) > 0 Then
                                                    ' In team mode the first row for this game and side
                                                    ' adds 1 to the team and 0.5 to the total, so a game
                                                    ' between two counted teams adds exactly 1 to the
                                                    ' total; clearing gTeam stops the side's other
                                                    ' batters from counting it again. Nine home batters
                                                    ' in one game add one game to the home team.
                                                    glSplitStats(UIDPos).Data(3) += 1
                                                    glSplitStats(UIDPos).Data(0) += 1
                                                    glSplitStats(0).Data(3) += 0.5
                                                    glSplitStats(0).Data(0) += 0.5
                                                    gTeam(.Data(C_LOG.Sched), .Data(C_LOG.Home)) = 0
                                                End If
                                            End If

                                            ' Pass 0 adds into the player or team row and pass 1
                                            ' into total row 0, so both receive the same sums.
                                            For pc As Integer = 0 To 1
                                                Dim Page As Integer = UIDPos
                                                If pc = 1 Then Page = 0

                                                'DATA
                                                For n As Integer = 3 To 27
                                                    glSplitStats(Page).Data(n) += .Data(n)
                                                Next n
                                                ' Log columns 3 to 27 line up with split columns of
                                                ' the same number, while log column 36 is stored in
                                                ' split column 31.
                                                glSplitStats(Page).Data(31) += .Data(36)
                                            Next pc
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next b
        End If

        ' Must run before the rate loop, because team rows read mTeamGames for column 76.
        If glRep.Team Then GetTeamReportGames()

        'BATTERS
        For b As Integer = 0 To glSplitStats.Count - 1
            ' Rates are computed for every row including row 0, whose sums give rates for the
            ' whole selection; each division is guarded, so a zero denominator leaves the column
            ' unchanged.
            With glSplitStats(b)

                'AVERAGE
                Dim tot1 As Single = .Data(6)
                Dim tot2 As Single = .Data(4)
                ' Average is Data(6) over Data(4): 30 and 100 give 0.300.
                If tot2 > 0 Then .Data(15) = tot1 / tot2

                'OBP
                tot1 = .Data(6) + .Data(13) + .Data(22)
                ' The on-base rate adds Data(13) and Data(22) to the numerator, and those two plus
                ' Data(20) to the denominator.
                tot2 = .Data(4) + .Data(13) + .Data(20) + .Data(22)
                If tot2 > 0 Then .Data(16) = tot1 / tot2

                'SINGLES AND TOTAL BASES
                Dim s As Integer = .Data(6) - .Data(7) - .Data(8) - .Data(9)
                ' Singles are Data(6) less Data(7), Data(8) and Data(9), and total bases weight
                ' those three by 2, 3 and 4. With 30, 6, 1 and 4 that is 19 + 12 + 3 + 16 = 50, so
                ' slugging below is 50 / 100 = 0.500.
                .Data(18) = s + (.Data(7) * 2) + (.Data(8) * 3) + (.Data(9) * 4)

                'SLG
                tot1 = .Data(18)
                tot2 = .Data(4)
                If tot2 > 0 Then .Data(17) = tot1 / tot2

                'OPS
                .Data(24) = .Data(16) + .Data(17)

                'RUNS CREATED
                tot1 = .Data(6) + .Data(13)
                tot2 = .Data(4) + .Data(13)
                ' Runs created multiplies the share (Data(6) + Data(13)) / (Data(4) + Data(13)) by
                ' total bases in Data(18); the per-game value below divides it by the games in
                ' Data(3).
                If tot2 > 0 Then .Data(27) = tot1 / tot2 * .Data(18)

                'RUNS CREATED PER GAME
                tot1 = .Data(27)
                tot2 = .Data(3)
                If tot2 > 0 Then .Data(28) = tot1 / tot2

                'SB%
                tot1 = .Data(11)
                tot2 = .Data(11) + .Data(12)
                If tot2 > 0 Then .Data(29) = tot1 / tot2

                'CURRENT POS
                Dim pUID As Integer = .Data(1)
                Dim tie As Integer = 0

                'HITTER
                If glRep.Team Then
                    ' Team rows use the row index as tie, which is 0 only for the total row; that
                    ' sends row 0 to the selection-level reference and team rows to
                    ' glTeamsDB(pUID).
                    tie = b

                    'DOWNGRADE OR UPGRADE TO POSITION ONLY VS REAL PITCHER TEAM 'n POS
                ElseIf glData.TeamMenu = 3 And b = 0 Then
                    ' With TeamMenu 3 the total row is tied to the selected team glData.Team, so
                    ' its reference columns come from that team.
                    tie = glData.Team
                    pUID = glData.Team
                Else

                    'FIND THE BATER'S TEAM-P LEAGUE OR TEAMA AND GET TEAM-P
                    For t2 As Integer = 0 To 5
                        ' Scans up to six stored ID and team pairs on the UID and takes the first
                        ' whose team matches a single-team TeamF, or the first stored ID when
                        ' TeamF is 0. With a conference filter the target TeamF - (glConfDB.Count
                        ' - 1) is zero or negative, so a positive team number cannot match it.
                        If glUIDDB(pUID).ReverseID_BID(t2) > 0 Then
                            If glUIDDB(pUID).ReverseID_BT(t2) = glRep.TeamF - (glConfDB.Count - 1) Or glRep.TeamF = 0 Then
                                tie = glUIDDB(pUID).ReverseID_BID(t2)
                                Exit For
                            End If
                        End If
                    Next t2
                End If

                'CATEGORY STATS
                For n As Integer = 1 To 25
                    'TEAMS
                    If glRep.Team = True Or tie = 0 Or (glData.TeamMenu = 3 And b = 0) Then
                        ' A row with tie 0 takes reference values for the whole selection: slot 0
                        ' of glTeamsDB for all teams, the chosen team, or a sum over a
                        ' conference's teams.
                        If tie = 0 Then
                            'CURRENT TEAM
                            Select Case glRep.TeamF
                                'All Teams
                                Case 0
                                    .Data(50 + n) = glTeamsDB(tie).Real_B(n)
                                    'Specific Teams
                                Case Is > glConfDB.Count - 1
                                    .Data(50 + n) = glTeamsDB(glRep.TeamF - (glConfDB.Count - 1)).Real_B(n)
                                    'Team Conference
                                Case Else
                                    ' The conference case adds into Data(50 + n) instead of
                                    ' assigning, so it depends on the column still holding its
                                    ' starting value.
                                    Dim ttt As Integer = glTeamsDB.Count - 1
                                    For t As Integer = 1 To ttt
                                        If glTeamsDB(t).Conf = glRep.TeamF Then .Data(50 + n) += glTeamsDB(t).Real_B(n)
                                    Next t
                            End Select
                        Else
                            ' Team rows, and the total row under TeamMenu 3, read the team whose
                            ' number is in pUID.
                            .Data(50 + n) = glTeamsDB(pUID).Real_B(n)
                        End If
                        'BATTERS
                    Else
                        'TEAM SELECTED 
                        If glRep.TeamF > 0 Then
                            ' Player rows read the tied batter's reference line: Real_T when a
                            ' team or conference is selected, Real_S when all teams are shown.
                            .Data(50 + n) = glBattersDB(tie).Stats.Real_T(n)
                            'ALL TEAMS
                        Else
                            .Data(50 + n) = glBattersDB(tie).Stats.Real_S(n)
                        End If
                    End If
                Next n

                'LEAGUE
                If glRep.TeamF > 0 And glRep.TeamF <= glConfDB.Count - 1 Then
                    'REAL BA
                    If .Data(52) > 0 Then .Data(69) = .Data(54) / .Data(52)

                    'REAL OBP
                    If .Data(52) + .Data(61) + .Data(66) + .Data(64) > 0 Then .Data(70) = (.Data(54) + .Data(61) + .Data(64)) / (.Data(52) + .Data(61) + .Data(66) + .Data(64))

                    'REAL SLG
                    If .Data(52) > 0 Then .Data(71) = .Data(72) / .Data(52)

                    'REAL RUNS CREATED
                    If .Data(52) + .Data(61) > 0 Then .Data(73) = (.Data(54) + .Data(61)) * .Data(72) / (.Data(52) + .Data(61))

                    'REAL SB%
                    If .Data(59) + .Data(60) > 0 Then .Data(74) = .Data(59) / (.Data(59) + .Data(60))

                    'REAL OPS
                    If .Data(52) + .Data(61) + .Data(66) + .Data(64) > 0 Then .Data(75) = (.Data(54) + .Data(61) + .Data(64)) / (.Data(52) + .Data(61) + .Data(66) + .Data(64)) + .Data(72) / .Data(52)
                End If

                'GAMES
                If glRep.Team And b > 0 Then
                    ' Team rows take the filtered schedule count from GetTeamReportGames; player
                    ' rows and the total row take Games of the tied batter, which for tie 0 is
                    ' entry 0 of glBattersDB.
                    .Data(76) = mTeamGames(pUID)
                Else
                    .Data(76) = glBattersDB(tie).Games
                End If

            End With
        Next b
    End Sub

    ''' <summary>
    ''' Returns True only when none of TeamA, Weekly, Month, BatPos, PRole or Park is set, meaning
    ''' the precomputed tables can answer the request; LR and TeamF are not checked here.
    ''' </summary>
    Public Function fFullSplit() As Boolean
        With glRep
            fFullSplit = True

            If .TeamA > 0 Then fFullSplit = False
            If .Weekly Then fFullSplit = False
            If .Month > 0 Then fFullSplit = False
            If .BatPos > 0 Then fFullSplit = False
            If .PRole > 0 Then fFullSplit = False
            If .Park > 0 Then fFullSplit = False

        End With
    End Function

    ''' <summary>
    ''' Pitching counterpart of GetBatStats with the same filters, row keying, team list and
    ''' reference lookup, plus a starter or reliever filter on the log path. Rate columns treat
    ''' Data(11) as outs, reference columns run from 51 to 79 and games go in column 83.
    ''' </summary>
    Public Sub GetPitchStats()
        Dim gTeam(glScheduleDB.Count - 1, 1) As Integer
        If glRep.Team Then
            For g As Integer = 1 To glScheduleDB.Count - 1
                gTeam(g, 0) = glScheduleDB(g).Team(0)
                gTeam(g, 1) = glScheduleDB(g).Team(1)
            Next g
        End If

        'RESET & CLEAR STATS ARRAY
        glSplitStats.Clear()
        ' Row 0 again collects the totals; pitching rows are created with argument 90 instead of
        ' 91.
        glSplitStats.Add(New Def_Collections.c_Stats1_COL(90))

        'VARIABLES AND ARRAYS
        Dim uid(glUIDDB.Count - 1) As Integer

        'ONLY pitchers
        If glRep.LR > 0 Or fFullSplit() Then

            If glRep.Team Then 'TEAMS

                For t1 As Integer = 1 To glTeamsDB.Count - 1
                    Dim t As Integer = t1
                    Dim conf As Integer = glTeamsDB(t).Conf
                    Dim bGoodGame As Boolean = True

                    'LEAGUE
                    Select Case glRep.TeamF
                        'All Teams
                        Case 0
                        'Team Conference
                        Case Is <= glConfDB.Count - 1
                            If conf <> glRep.TeamF Then bGoodGame = False
                            'Specific Teams
                        Case Else
                            If t <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                    End Select

                    If bGoodGame Then
                        Dim r As Integer = uid(t)
                        If r = 0 Then
                            glSplitStats.Add(New Def_Collections.c_Stats1_COL(90))
                            r = glSplitStats.Count - 1
                            glSplitStats(r).Data(1) = t
                            uid(t) = r
                        End If
                        For n As Integer = 3 To 40
                            ' Team pitching sums columns 3 to 40 from glTStatsP in the LR and
                            ' TeamA slice into both the team row and the total.
                            glSplitStats(r).Data(n) += glTStatsP(t1).Data(n, glRep.LR, glRep.TeamA)
                            glSplitStats(0).Data(n) += glTStatsP(t1).Data(n, glRep.LR, glRep.TeamA)
                        Next n
                    End If
                Next t1

            Else 'PITCHERS

                For p As Integer = 1 To glPTStatsP.Count - 1

                    'GET UID POSITION
                    Dim UIDP As Integer = 0
                    Dim TieF As Integer = 0
                    ' Same UID and owning-team layout as the batting tables.
                    UIDP = glPTStatsP(p).Data(1, 0, 0)
                    TieF = glPTStatsP(p).Data(2, 0, 0)

                    Dim bGoodGame As Boolean = True

                    'LEAGUE
                    Select Case glRep.TeamF
                        'All Teams
                        Case 0
                        'Team Conference
                        Case Is <= glConfDB.Count - 1
                            If glTeamsDB(TieF).Conf <> glRep.TeamF Then bGoodGame = False
                            'Specific Teams
                        Case Else
                            If TieF <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                    End Select

                    If bGoodGame Then
                        Dim r As Integer = uid(UIDP)
                        If r = 0 Then
                            glSplitStats.Add(New Def_Collections.c_Stats1_COL(90))
                            r = glSplitStats.Count - 1
                            glSplitStats(r).Data(1) = UIDP
                            uid(UIDP) = r
                        End If

                        'TEAM LIST
                        For tt As Integer = 36 To 40
                            If glSplitStats(r).Data(tt) = TieF Then
                                Exit For
                            ElseIf glSplitStats(r).Data(tt) = 0 Then
                                glSplitStats(r).Data(tt) = TieF
                                Exit For
                            End If
                        Next tt

                        'STATS
                        For n As Integer = 3 To 35
                            ' Columns 3 to 35 go to both the pitcher's row and the total.
                            glSplitStats(r).Data(n) += glPTStatsP(p).Data(n, glRep.LR, glRep.TeamA)
                            glSplitStats(0).Data(n) += glPTStatsP(p).Data(n, glRep.LR, glRep.TeamA)
                        Next n
                    End If
                Next p

            End If

        Else 'BOTH pitchers and PITCHERS
            ' Log path over glLogP, reached when LR is 0 and a filter checked by fFullSplit is
            ' set.
            For p As Integer = 1 To glLogP.Count - 1

                ' Replaced by the pitching team's number in team mode, as in the batting log path.
                Dim UIDP As Integer = glLogP(p).Data(C_LOG.PitchID)

                Dim bGoodGame As Boolean = True

                With glLogP(p)

                    If bGoodGame Then

                        'Filter by Month
                        Dim mt As Integer = glRep.Month
                        If mt > 0 Then
                            mt += (glScheduleDB(1).Month - 1)
                            If mt <> glScheduleDB(.Data(C_LOG.Sched)).Month Then bGoodGame = False
                        End If


                        'Filter by Month Week, if requested
                        If glRep.Weekly Then
                            If glScheduleDB(.Data(C_LOG.Sched)).Month < glWeek.Dates(0, 0) Then bGoodGame = False
                            If glScheduleDB(.Data(C_LOG.Sched)).Month = glWeek.Dates(0, 0) Then If glScheduleDB(.Data(C_LOG.Sched)).Day < glWeek.Dates(1, 0) Then bGoodGame = False
                            If glScheduleDB(.Data(C_LOG.Sched)).Month > glWeek.Dates(0, 1) Then bGoodGame = False
                            If glScheduleDB(.Data(C_LOG.Sched)).Month = glWeek.Dates(0, 1) Then If glScheduleDB(.Data(C_LOG.Sched)).Day > glWeek.Dates(1, 1) Then bGoodGame = False
                        End If

                        If bGoodGame Then

                            'pitcher team
                            Dim pTeam As Integer = glScheduleDB(.Data(C_LOG.Sched)).Team(.Data(C_LOG.Home))
                            ' Home selects the pitcher's side; the opponent is Team(1 - Home).
                            If glRep.Team Then UIDP = pTeam


                            'pitchinging Team conference
                            Dim pConf As Integer = glTeamsDB(pTeam).Conf

                            'Vieing Team
                            Dim vTeam As Integer = glScheduleDB(.Data(C_LOG.Sched)).Team(1 - .Data(C_LOG.Home))

                            'Conference of the vieing player's team
                            Dim vConf As Integer = glTeamsDB(vTeam).Conf

                            'Ballpark?
                            Dim park As Integer = glScheduleDB(.Data(C_LOG.Sched)).GamePark
                            If park = 0 Then
                                park = glTeamsDB(glScheduleDB(.Data(C_LOG.Sched)).Team(1)).Park
                            End If
                            If glRep.Park > 0 Then
                                If park = glRep.Park = False Then bGoodGame = False
                            End If

                            If bGoodGame Then

                                'LEAGUE
                                Select Case glRep.TeamF
                                    'All Teams
                                    Case 0
                                    'Team Conference
                                    Case Is <= glConfDB.Count - 1
                                        If pConf <> glRep.TeamF Then bGoodGame = False
                                        'Specific Teams
                                    Case Else
                                        If pTeam <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                                End Select

                                If bGoodGame Then

                                    'AGAINST
                                    Select Case glRep.TeamA
                                        'All Teams
                                        Case 0
                                        'Team Conference
                                        Case Is <= glConfDB.Count - 1
                                            If vConf <> glRep.TeamA Then bGoodGame = False
                                            'Specific Teams
                                        Case Else
                                            If vTeam <> glRep.TeamA - (glConfDB.Count - 1) Then bGoodGame = False
                                    End Select

                                    If bGoodGame Then
                                        'PITCHER ROLE
                                        Select Case glRep.PRole

                                            'STARTERS ONLY
                                            Case 1
                                                ' Role 1 drops rows whose Starter is 0, role 2 drops
                                                ' rows whose Starter is 1, and any other role keeps
                                                ' both.
                                                If .Data(C_LOG.Starter) = 0 Then bGoodGame = False

                                                'RELIEF ONLY
                                            Case 2
                                                If .Data(C_LOG.Starter) = 1 Then bGoodGame = False


                                                'ALL PITCHERS
                                            Case Else 'Do Nothing
                                        End Select

                                        'Still Good to process?
                                        If bGoodGame Then

                                            ' The pitcher UID, or the team number in team mode,
                                            ' keys the row as in batting.
                                            Dim UIDPos As Integer = uid(UIDP)
                                            If UIDPos = 0 Then
                                                glSplitStats.Add(New Def_Collections.c_Stats1_COL(90))
                                                UIDPos = glSplitStats.Count - 1
                                                glSplitStats(UIDPos).Data(1) = UIDP
                                                uid(UIDP) = UIDPos
                                            End If


                                            'TEAM LIST
                                            For tt As Integer = 36 To 40
                                                If glSplitStats(UIDPos).Data(tt) = pTeam Then
                                                    Exit For
                                                ElseIf glSplitStats(UIDPos).Data(tt) = 0 Then
                                                    glSplitStats(UIDPos).Data(tt) = pTeam
                                                    Exit For
                                                End If
                                            Next tt


                                            'IF DOING TEAMS
                                            If glRep.Team = False Then
                                            Else
                                                'TEAMS
                                                If gTeam(.Data(C_LOG.Sched), .Data(C_LOG.Home)) > 0 Then

                                                    'QS AND GS
                                                    glSplitStats(UIDPos).Data(5) += 1
                                                    ' The first row per game and side credits one start
                                                    ' in Data(5) and Data(0) to the team and a full 1 to
                                                    ' the total, so a game between two counted teams
                                                    ' adds 2 to total Data(0); the division by 2 after
                                                    ' the loop turns that back into a game count, while
                                                    ' total Data(5) stays a count of team starts.
                                                    glSplitStats(UIDPos).Data(0) += 1
                                                    glSplitStats(0).Data(5) += 1
                                                    glSplitStats(0).Data(0) += 1

                                                    ' Clearing stops later pitchers of the same side and
                                                    ' game from counting it again.
                                                    gTeam(.Data(C_LOG.Sched), .Data(C_LOG.Home)) = 0
                                                End If
                                            End If

                                            ' Pass 0 credits the pitcher or team row, pass 1 the
                                            ' total.
                                            For pc As Integer = 0 To 1
                                                Dim Page As Integer = UIDPos
                                                If pc = 1 Then Page = 0

                                                'CREDITS
                                                For x As Integer = 3 To 25
                                                    glSplitStats(Page).Data(x) += .Data(x)
                                                Next
                                                ' Log columns 3 to 25 map to the same split columns;
                                                ' log 26, 27 and 28 move to 32, 33 and 34, which the
                                                ' rate loop below does not overwrite.
                                                glSplitStats(Page).Data(32) += .Data(26)
                                                glSplitStats(Page).Data(33) += .Data(27)
                                                glSplitStats(Page).Data(34) += .Data(28)
                                            Next pc
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next p
        End If

        'THE 2-WAY split
        glSplitStats(0).Data(0) /= 2

        ' The recount must precede the rate loop, which copies mTeamGames into column 83.
        If glRep.Team Then GetTeamReportGames()

        'G CALCULATIONS
        For p As Integer = 0 To glSplitStats.Count - 1
            With glSplitStats(p)

                'ERA
                Dim tot1 As Single = 9 * .Data(14)
                ' Data(11) is in outs, so dividing by 3 gives innings, and ERA is nine times
                ' Data(14) per inning. 60 outs and 8 in Data(14) give 20 innings and 72 / 20 =
                ' 3.60.
                Dim tot2 As Single = .Data(11) / 3
                If tot2 > 0 Then .Data(22) = tot1 / tot2

                'WHIP
                tot1 = .Data(12) + .Data(16)
                tot2 = .Data(11) / 3
                ' Data(12) plus Data(16) per inning.
                If tot2 > 0 Then .Data(23) = tot1 / tot2

                'K/BB
                tot1 = .Data(18)
                tot2 = .Data(16)
                If tot2 > 0 Then .Data(26) = tot1 / tot2

                'K/9
                tot1 = .Data(18) * 9
                tot2 = .Data(11) / 3
                If tot2 > 0 Then .Data(27) = tot1 / tot2

                'IP PER GAME
                tot1 = .Data(11) / 3
                tot2 = .Data(5)
                ' Innings per game divide by Data(5), which in team mode is the start count
                ' credited once per game.
                If tot2 > 0 Then .Data(28) = tot1 / tot2

                'H/9
                tot1 = 9 * .Data(12)
                tot2 = .Data(11) / 3
                If tot2 > 0 Then .Data(29) = tot1 / tot2

                'BB/9
                tot1 = .Data(16)
                tot2 = .Data(11) / 3
                ' Data(16) per nine innings, the same form as H/9 written as a ratio times 9.
                If tot2 > 0 Then .Data(30) = tot1 / tot2 * 9

                'W-L PCT
                tot1 = .Data(3)
                tot2 = .Data(3) + .Data(4)
                ' Share of Data(3) in Data(3) plus Data(4): 12 and 8 give 0.600.
                If tot2 > 0 Then .Data(31) = tot1 / tot2

                'CURRENT POS
                Dim pUID As Integer = .Data(1)
                Dim tie As Integer = 0

                'PITCHER
                If glRep.Team Then
                    tie = p

                    'DOWNGRADE OR UPGRADE TO POSITION ONLY VS REAL PITCHER TEAM 'n POS
                ElseIf glData.TeamMenu = 3 And p = 0 Then
                    tie = glData.Team
                    pUID = glData.Team
                Else

                    'FIND THE pitcher'S TEAM-P LEAGUE OR TEAMA AND GET TEAM-P
                    For t2 As Integer = 0 To 5
                        ' Same six-slot search as for batters, using the pitcher ID and team
                        ' arrays.
                        If glUIDDB(pUID).ReverseID_PID(t2) > 0 Then
                            If glUIDDB(pUID).ReverseID_PT(t2) = glRep.TeamF - (glConfDB.Count - 1) Or glRep.TeamF = 0 Then
                                tie = glUIDDB(pUID).ReverseID_PID(t2)
                                Exit For
                            End If
                        End If
                    Next t2
                End If

                'CATEGORY STATS
                For n As Integer = 1 To 29
                    'TEAMS
                    If glRep.Team = True Or tie = 0 Or (glData.TeamMenu = 3 And p = 0) Then
                        If tie = 0 Then
                            'CURRENT TEAM
                            Select Case glRep.TeamF
                                'All Teams
                                Case 0
                                    ' Rows with tie 0 use team-level pitching reference: slot 0 of
                                    ' glTeamsDB, one team, or a conference sum.
                                    .Data(50 + n) = glTeamsDB(tie).Real_P(n)
                                    'Specific Teams
                                Case Is > glConfDB.Count - 1
                                    .Data(50 + n) = glTeamsDB(glRep.TeamF - (glConfDB.Count - 1)).Real_P(n)
                                    'Team Conference
                                Case Else
                                    Dim ttt As Integer = glTeamsDB.Count - 1
                                    For t As Integer = 1 To ttt
                                        If glTeamsDB(t).Conf = glRep.TeamF Then .Data(50 + n) += glTeamsDB(t).Real_P(n)
                                    Next t
                            End Select
                        Else
                            ' Team rows, and the total row under TeamMenu 3, read the team
                            ' numbered pUID.
                            .Data(50 + n) = glTeamsDB(pUID).Real_P(n)
                        End If
                        'pitchers
                    Else
                        'TEAM SELECTED 
                        If glRep.TeamF > 0 Then
                            ' Tied pitchers take their own reference line, Real_T for a selected
                            ' team or conference and Real_S otherwise.
                            .Data(50 + n) = glPitchersDB(tie).Stats.Real_T(n)
                            'ALL TEAMS
                        Else
                            .Data(50 + n) = glPitchersDB(tie).Stats.Real_S(n)
                        End If
                    End If
                Next n

                'NON REFERENCING LEAGUE
                If .Data(53) > 0 Then .Data(79) = .Data(58) / 3 / .Data(53)
                ' These reference rates run for every row whatever the TeamF filter, with Data(58)
                ' treated as outs: 78 is Data(63) per nine innings, 77 is Data(63) over Data(62),
                ' 75 is Data(62) plus Data(59) per inning, and 74 is nine times Data(60) per
                ' inning.
                If .Data(58) > 0 Then .Data(78) = .Data(63) / (.Data(58) / 3) * 9
                If .Data(62) > 0 Then .Data(77) = .Data(63) / .Data(62)
                If .Data(58) > 0 Then .Data(75) = (.Data(62) + .Data(59)) / (.Data(58) / 3)
                If .Data(58) > 0 Then .Data(74) = 9 * .Data(60) / (.Data(58) / 3)
                tot1 = 9 * .Data(62)
                tot2 = .Data(58) / 3
                ' Column 80 is nine times Data(62) per inning, guarded against zero outs.
                If tot2 > 0 Then .Data(80) = tot1 / tot2

                'GAMES
                If glRep.Team And p > 0 Then
                    ' Team rows take mTeamGames; player rows and the total row take the tied
                    ' pitcher's Games.
                    .Data(83) = mTeamGames(pUID)
                Else
                    .Data(83) = glPitchersDB(tie).Games
                End If

            End With
        Next p
    End Sub

    ''' <summary>
    ''' Orders row indexes of glSplitStats into glSplitStatsSort by the column in glRep.Sort,
    ''' repeating adjacent-swap passes until one makes no swap; total row 0 is left out because
    ''' sorting starts at position 1. Rate columns are weighted so pitchers reaching an innings
    ''' threshold rank ahead of those who do not, DefGames replaces the games base of that
    ''' threshold, and NoQual pushes non-qualifiers to the end.
    ''' </summary>
    Public Sub SortPitchStats(Optional ByVal DefGames As Integer = 0, Optional ByVal NoQual As Boolean = False)
        ' Position 0 of the new array keeps 0 and so points at the total row.
        ReDim glSplitStatsSort(glSplitStats.Count - 1)
        Dim Weighted As Boolean
        Dim Back As Boolean
        Dim Sorted As Boolean

        For a As Integer = 1 To glSplitStats.Count - 1
            glSplitStatsSort(a) = a
        Next a

        Weighted = False
        Back = False
        Select Case glRep.Sort
            ' These are per-inning or ratio columns that need a minimum workload to rank fairly.
            Case 22, 23, 26, 27, 28, 29, 30, 31, 74, 75, 77, 78, 79
                Weighted = True
        End Select

        'REVERSE SORTING
        Select Case glRep.Sort
            ' Lower is better for these columns, so their order runs ascending.
            Case 22, 23, 29, 30, 74, 75
                Back = True
            Case Else

        End Select

        Sorted = False
        Do Until Sorted
            Sorted = True
            ' Each pass compares positions n and n + 1 and swaps them when out of order; with
            ' fewer than three rows the body never runs.
            For n As Integer = 1 To glSplitStats.Count - 2
                Dim Stats(1) As Single
                Stats(0) = glSplitStats(glSplitStatsSort(n)).Data(glRep.Sort)
                Stats(1) = glSplitStats(glSplitStatsSort(n + 1)).Data(glRep.Sort)

                'WEIGHTED SORTING
                If Weighted And glRep.Team = False Then
                    ' Weighting applies only to player rows; for both compared rows the key is
                    ' shifted by 10000 when the row qualifies.
                    For x As Integer = 0 To 1
                        Dim Continues As Boolean = True
                        Dim uid As Integer = glSplitStats(glSplitStatsSort(n + x)).Data(1)

                        Dim tempS As Single
                        tempS = glPStatsP(glUIDDB(uid).PitchID).Data(11, 0, 0)
                        Dim ipCheck As Single = glSplitStats(glSplitStatsSort(n + x)).Data(11)
                        If ipCheck <> tempS Then ipCheck = tempS

                        ' Workload is the row's outs in Data(11), or Data(58) when sorting a
                        ' reference column above 50.
                        tempS = glSplitStats(glSplitStatsSort(n + x)).Data(11)
                        If glRep.Sort > 50 Then tempS = glSplitStats(glSplitStatsSort(n + x)).Data(58)

                        Dim numTeams As Integer = 0
                        Dim games As Integer = 0
                        ' For a split column the games base is the average of GetTeamGP over the
                        ' teams in TeamPT, rounded into an Integer: teams with 40 and 41 games
                        ' give 40.5, which rounds to 40.
                        If glRep.Sort < 51 Then
                            For t1 As Integer = 0 To 5
                                If glUIDDB(uid).TeamPT(t1) > 0 Then
                                    numTeams += 1
                                    games += GetTeamGP(glUIDDB(uid).TeamPT(t1))
                                End If
                            Next t1
                            games = games / numTeams
                        End If
                        ' Reference sorts use the row's own games column 83 instead.
                        If glRep.Sort > 50 Then games = glSplitStats(glSplitStatsSort(n + x)).Data(83)

                        If DefGames > 0 Then games = DefGames

                        ' Qualifying needs at least three outs, one inning, per game: with 30
                        ' games a pitcher needs 90 outs. Qualifiers move 10000 toward the front in
                        ' either sort direction.
                        If tempS >= games * 3 Then
                            If Back Then
                                Stats(x) -= 10000
                            Else
                                Stats(x) += 10000
                            End If
                        Else
                            ' With NoQual a non-qualifier's key is pinned to the back (10000
                            ' ascending, -10000 descending) and its Data(58) is zeroed, changing
                            ' the stored row and not only the key.
                            If NoQual Then
                                If Back Then
                                    Stats(x) = 10000
                                Else
                                    Stats(x) = -10000
                                End If
                                glSplitStats(glSplitStatsSort(n + x)).Data(58) = 0
                            End If
                        End If
                    Next x
                End If

                If glRep.Sort = 0 Then 'SORT BY NAME
                    Dim t1 As Integer = CInt(glSplitStats(glSplitStatsSort(n)).Data(1))
                    Dim t2 As Integer = CInt(glSplitStats(glSplitStatsSort(n + 1)).Data(1))
                    ' Name order compares sName followed by cName as one string, ascending.
                    If glUIDDB(t1).sName & glUIDDB(t1).cName > glUIDDB(t2).sName & glUIDDB(t2).cName Then
                        Dim s As Integer = glSplitStatsSort(n)
                        glSplitStatsSort(n) = glSplitStatsSort(n + 1)
                        glSplitStatsSort(n + 1) = s
                        Sorted = False
                    End If
                Else 'SORT BY STAT
                    ' Descending by default, swapping when the first value is smaller; Back flips
                    ' it to ascending.
                    Dim tempB As Boolean = Stats(0) < Stats(1)
                    If Back Then tempB = Stats(0) > Stats(1)

                    If tempB Then
                        Dim s As Integer = glSplitStatsSort(n)
                        glSplitStatsSort(n) = glSplitStatsSort(n + 1)
                        glSplitStatsSort(n + 1) = s
                        Sorted = False
                    End If
                End If
            Next n
        Loop

    End Sub

    ''' <summary>
    ''' Batting counterpart of SortPitchStats. Here Back marks the rate columns that need a workload
    ''' threshold, but the comparison stays descending for every column, so qualifiers lead and
    ''' non-qualifiers trail when NoQual is set.
    ''' </summary>
    Public Sub SortBatStats(Optional ByVal DefGames As Integer = 0, Optional ByVal NoQual As Boolean = False)
        ReDim glSplitStatsSort(glSplitStats.Count - 1)
        Dim Back As Boolean
        Dim Sorted As Boolean
        For a As Integer = 1 To glSplitStats.Count - 1
            glSplitStatsSort(a) = a
        Next a

        'GET  ONLY STATS THAT CAN REFERENCE LEAGUE
        Back = False
        Select Case glRep.Sort
            ' Columns 15, 16, 17 and 24 are the average, on-base, slugging and OPS columns from
            ' GetBatStats, and 69, 70, 71 and 75 their reference versions.
            Case 15, 16, 17, 24, 69, 70, 71, 75
                Back = True
        End Select

        Sorted = False
        Do Until Sorted
            Sorted = True
            For n As Integer = 1 To glSplitStats.Count - 2
                Dim tempS(1) As Single
                tempS(0) = glSplitStats(glSplitStatsSort(n)).Data(glRep.Sort)
                tempS(1) = glSplitStats(glSplitStatsSort(n + 1)).Data(glRep.Sort)

                'WEIGHTED SORTING
                If Back And glRep.Team = False Then
                    For x As Integer = 0 To 1
                        Dim Continues As Boolean = True
                        Dim uid As Integer = glSplitStats(glSplitStatsSort(n + x)).Data(1)

                        Dim temp As Integer = CInt(glPStatsB(glUIDDB(uid).BatID).Data(25, 0, 0))
                        ' Workload is the row's Data(25), or Data(68) for reference sorts.
                        temp = CInt(glSplitStats(glSplitStatsSort(n + x)).Data(25))
                        If glRep.Sort > 50 Then temp = CInt(glSplitStats(glSplitStatsSort(n + x)).Data(68))

                        Dim numTeams As Integer = 0
                        Dim games As Integer = 0
                        If glRep.Sort < 51 Then
                            For t1 As Integer = 0 To 5
                                ' Team games are averaged over the TeamBT slots up to the first
                                ' empty one and rounded into an Integer.
                                If glUIDDB(uid).TeamBT(t1) > 0 Then
                                    numTeams += 1
                                    games += GetTeamGP(glUIDDB(uid).TeamBT(t1))
                                Else
                                    Exit For
                                End If
                            Next t1
                            games = games / numTeams
                        End If
                        If glRep.Sort > 50 Then games = glSplitStats(glSplitStatsSort(n + x)).Data(76)
                        If DefGames > 0 Then games = DefGames

                        ' A hitter qualifies with at least 3.1 times the games base: 50 games need
                        ' 155. Qualifiers gain 10000.
                        If temp >= games * 3.1 Then
                            tempS(x) += 10000
                        Else
                            ' With NoQual a non-qualifier drops to -1000 and its Data(68) is
                            ' cleared in the stored row.
                            If NoQual Then
                                glSplitStats(glSplitStatsSort(n + x)).Data(68) = 0
                                tempS(x) = -1000
                            End If
                        End If
                    Next x
                End If

                If glRep.Sort = 0 Then 'SORT BY NAME
                    Dim t1 As Integer = CInt(glSplitStats(glSplitStatsSort(n)).Data(1))
                    Dim t2 As Integer = CInt(glSplitStats(glSplitStatsSort(n + 1)).Data(1))
                    If glUIDDB(t1).sName & glUIDDB(t1).cName > glUIDDB(t2).sName & glUIDDB(t2).cName Then
                        Dim s As Integer = glSplitStatsSort(n)
                        glSplitStatsSort(n) = glSplitStatsSort(n + 1)
                        glSplitStatsSort(n + 1) = s
                        Sorted = False
                    End If
                Else 'SORT BY STAT
                    If tempS(0) < tempS(1) Then
                        Dim s As Integer = glSplitStatsSort(n)
                        glSplitStatsSort(n) = glSplitStatsSort(n + 1)
                        glSplitStatsSort(n + 1) = s
                        Sorted = False
                    End If
                End If
            Next n
        Loop
    End Sub

    ''' <summary>
    ''' Fielding counterpart of the sort routines without parameters; the threshold factor defGames
    ''' depends on the sort column, qualifiers gain 10000, the order is descending, and
    ''' non-qualifiers keep their plain values.
    ''' </summary>
    Public Sub SortFieldStats()
        ReDim glSplitStatsSort(glSplitStats.Count - 1)
        Dim Back As Boolean
        Dim defGames As Single
        Dim Sorted As Boolean
        For a As Integer = 1 To glSplitStats.Count - 1
            glSplitStatsSort(a) = a
        Next a

        'GET ONLY STATS THAT CAN REFERENCE LEAGUE
        Back = False
        defGames = 1
        Select Case glRep.Sort
            Case 9, 12, 13, 58, 59, 60
                Back = True

                ' The factor on games is 1 by default, 0.5 for column 12 and about two thirds for
                ' column 13, so with 90 games column 12 needs 45.
                If glRep.Sort = 12 Then defGames = 0.5
                If glRep.Sort = 13 Then defGames = 0.6666667
        End Select

        Sorted = False
        Do Until Sorted
            Sorted = True
            For n As Integer = 1 To glSplitStats.Count - 2
                Dim tempS(1) As Single
                tempS(0) = glSplitStats(glSplitStatsSort(n)).Data(glRep.Sort)
                tempS(1) = glSplitStats(glSplitStatsSort(n + 1)).Data(glRep.Sort)

                'WEIGHTED SORTING
                If Back And glRep.Team = False Then
                    For x As Integer = 0 To 1
                        Dim Continues As Boolean = True
                        Dim uid As Integer = glSplitStats(glSplitStatsSort(n + x)).Data(1)

                        ' Workload is Data(11) of the player's overall fielding line at
                        ' glRep.FPos, or the row's Data(52) for reference sorts.
                        Dim tempS2 As Integer = glPStatsF(glUIDDB(uid).FieldID(glRep.FPos)).Data(11, 0)
                        If glRep.Sort > 50 Then tempS2 = glSplitStats(glSplitStatsSort(n + x)).Data(52)

                        Dim numTeams As Integer = 0
                        Dim games As Integer = 0
                        ' The games base averages GetTeamGP over the teams in TeamFT for this
                        ' position; reference sorts use the row's column 67.
                        If glRep.Sort < 50 Then
                            For t1 As Integer = 0 To 5
                                If glUIDDB(uid).TeamFT(t1, glRep.FPos) > 0 Then
                                    numTeams += 1
                                    games += GetTeamGP(glUIDDB(uid).TeamFT(t1, glRep.FPos))
                                End If
                            Next t1
                            games = games / numTeams
                        End If
                        If glRep.Sort > 50 Then games = glSplitStats(glSplitStatsSort(n + x)).Data(67)

                        ' Qualifiers gain 10000 and lead the descending order.
                        If tempS2 >= games * defGames Then
                            tempS(x) += 10000
                        End If

                    Next x
                End If

                If glRep.Sort = 0 Then 'SORT BY NAME
                    Dim t1 As Integer = CInt(glSplitStats(glSplitStatsSort(n)).Data(1))
                    Dim t2 As Integer = CInt(glSplitStats(glSplitStatsSort(n + 1)).Data(1))
                    If glUIDDB(t1).sName & glUIDDB(t1).cName > glUIDDB(t2).sName & glUIDDB(t2).cName Then
                        Dim s As Integer = glSplitStatsSort(n)
                        glSplitStatsSort(n) = glSplitStatsSort(n + 1)
                        glSplitStatsSort(n + 1) = s
                        Sorted = False
                    End If
                Else  'SORT BY STAT
                    If tempS(0) < tempS(1) Then

                        Dim s As Integer = glSplitStatsSort(n)
                        glSplitStatsSort(n) = glSplitStatsSort(n + 1)
                        glSplitStatsSort(n + 1) = s
                        Sorted = False
                    End If
                End If
            Next n
        Loop
    End Sub

    ''' <summary>
    ''' Builds fielding rows from precomputed tables only: team totals from glTStatsF indexed by
    ''' stat, TeamA and FPos, or player entries from glPTStatsF indexed by stat and TeamA, filtered
    ''' by position and TeamF. It then computes chances, fielding share, per-game and range rates,
    ''' scales team figures when all positions are combined, and adds reference columns 51 to 66 and
    ''' games column 67.
    ''' </summary>
    Public Sub GetFieldStats()
        Dim gTeam(glScheduleDB.Count - 1, 1) As Integer
        If glRep.Team Then
            For g As Integer = 1 To glScheduleDB.Count - 1
                gTeam(g, 0) = glScheduleDB(g).Team(0)
                gTeam(g, 1) = glScheduleDB(g).Team(1)
            Next g
        End If

        'RESET & CLEAR STATS ARRAY
        glSplitStats.Clear()
        ' Row 0 is the total; fielding rows are created with argument 80.
        glSplitStats.Add(New Def_Collections.c_Stats1_COL(80))

        'VARIABLES AND ARRAYS
        Dim uid(glUIDDB.Count - 1) As Integer

        If glRep.Team Then 'TEAMS

            For t1 As Integer = 1 To glTeamsDB.Count - 1
                Dim bGoodGame As Boolean = True

                'LEAGUE
                Select Case glRep.TeamF
                    'All Teams
                    Case 0
                    'Team Conference
                    Case Is <= glConfDB.Count - 1
                        If glTeamsDB(t1).Conf <> glRep.TeamF Then bGoodGame = False
                        'Specific Teams
                    Case Else
                        If t1 <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                End Select

                If bGoodGame Then
                    Dim r As Integer = uid(t1)
                    If r = 0 Then
                        glSplitStats.Add(New Def_Collections.c_Stats1_COL(80))
                        r = glSplitStats.Count - 1
                        glSplitStats(r).Data(1) = t1
                        uid(t1) = r
                    End If
                    For n As Integer = 4 To 20
                        ' Team fielding sums columns 4 to 20 of the TeamA and FPos slice into the
                        ' team row and the total.
                        glSplitStats(r).Data(n) += glTStatsF(t1).Data(n, glRep.TeamA, glRep.FPos)
                        glSplitStats(0).Data(n) += glTStatsF(t1).Data(n, glRep.TeamA, glRep.FPos)
                    Next n

                End If
            Next t1
            'FIELDERS
        Else
            For p As Integer = 1 To glPTStatsF.Count - 1

                'GET UID POSITION
                Dim UIDF As Integer = glPTStatsF(p).Data(1, 0)
                ' Each entry holds the UID in Data(1, 0), the team in Data(2, 0) and the position
                ' in Data(3, 0); entries for one player across teams and positions merge by UID.
                Dim TieF As Integer = glPTStatsF(p).Data(2, 0)
                Dim tLeg As Integer = glTeamsDB(TieF).Conf
                Dim Pos As Integer = glPTStatsF(p).Data(3, 0)

                ' The against-team choice is the second index of each player entry.
                Dim TieV As Integer = glRep.TeamA
                Dim bGoodGame As Boolean = True
                If glRep.FPos > 0 Then
                    ' With FPos set, entries at other positions are dropped; entries with position
                    ' 0 are dropped in every case.
                    If glRep.FPos = Pos = False Then bGoodGame = False
                End If
                'LEAGUE
                Select Case glRep.TeamF
                    'All Teams
                    Case 0
                    'Team Conference
                    Case Is <= glConfDB.Count - 1
                        If tLeg <> glRep.TeamF Then bGoodGame = False
                        'Specific Teams
                    Case Else
                        If TieF <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                End Select

                If Pos = 0 Then bGoodGame = False

                If bGoodGame Then
                    Dim r As Integer = uid(UIDF)
                    If r = 0 Then
                        glSplitStats.Add(New Def_Collections.c_Stats1_COL(80))
                        r = glSplitStats.Count - 1
                        glSplitStats(r).Data(1) = UIDF
                        uid(UIDF) = r
                    End If

                    'TEAM LIST
                    For tt As Integer = 36 To 40
                        If glSplitStats(r).Data(tt) = TieF Then
                            Exit For
                        ElseIf glSplitStats(r).Data(tt) = 0 Then
                            glSplitStats(r).Data(tt) = TieF
                            Exit For
                        End If
                    Next tt

                    'STATS
                    For n As Integer = 3 To 20
                        ' Columns 3 to 20 and column 25 are summed into the player row and the
                        ' total.
                        glSplitStats(r).Data(n) += glPTStatsF(p).Data(n, TieV)
                        glSplitStats(0).Data(n) += glPTStatsF(p).Data(n, TieV)
                    Next n

                    'CATCHER INTERF
                    glSplitStats(r).Data(25) += glPTStatsF(p).Data(25, TieV)
                    glSplitStats(0).Data(25) += glPTStatsF(p).Data(25, TieV)

                End If
            Next p

            ' The total row's columns 8, 16 and 17 are replaced by team-level sums over the same
            ' TeamF selection instead of sums of player entries.
            glSplitStats(0).Data(8) = 0
            glSplitStats(0).Data(16) = 0
            glSplitStats(0).Data(17) = 0
            For t1 As Integer = 1 To glTeamsDB.Count - 1
                Dim bGoodGame As Boolean = True

                'LEAGUE
                Select Case glRep.TeamF
                    'All Teams
                    Case 0
                    'Team Conference
                    Case Is <= glConfDB.Count - 1
                        If glTeamsDB(t1).Conf <> glRep.TeamF Then bGoodGame = False
                        'Specific Teams
                    Case Else
                        If t1 <> glRep.TeamF - (glConfDB.Count - 1) Then bGoodGame = False
                End Select

                If bGoodGame Then

                    glSplitStats(0).Data(16) += glTStatsF(t1).Data(16, glRep.TeamA, glRep.FPos)
                    glSplitStats(0).Data(17) += glTStatsF(t1).Data(17, glRep.TeamA, glRep.FPos)
                    glSplitStats(0).Data(8) += glTStatsF(t1).Data(8, glRep.TeamA, glRep.FPos)

                End If
            Next t1
        End If

        ' The recount is needed before column 67 is filled for team rows.
        If glRep.Team Then GetTeamReportGames()

        'CALCULATED STATS
        For b As Integer = 0 To glSplitStats.Count - 1
            With glSplitStats(b)

                '******************** FIELDING ********************

                'TC
                .Data(15) = .Data(5) + .Data(6) + .Data(7)

                'FPct
                Dim po As Single = .Data(5) + .Data(6)
                ' Fielding share is Data(5) plus Data(6) over those plus Data(7): 90, 5 and 5 give
                ' 95 / 100 = 0.95.
                Dim tc As Single = .Data(5) + .Data(6) + .Data(7)
                If tc > 0 Then .Data(9) = po / tc

                'PO + A PER GAME
                po = .Data(5) + .Data(6)
                tc = .Data(4)
                ' The per-game rate divides by the games in Data(4).
                If tc > 0 Then .Data(12) = po / tc

                'RF
                If glRep.Team Then
                    po = .Data(5) + .Data(6)
                    ' Team mode treats Data(11) as outs, so 27 outs make one nine-inning game:
                    ' 1,350 outs is 50 games.
                    tc = .Data(11) / 27
                    If tc > 0 Then .Data(13) = po / tc
                Else
                    po = .Data(5) + .Data(6)
                    tc = .Data(11)
                    tc = .Data(25)
                    ' Player mode uses Data(25) as outs and scales to nine innings: 30 over 81
                    ' outs, which is 27 innings, gives 10.0.
                    If tc > 0 Then .Data(13) = po / (tc / 3) * 9
                End If

                'CHANCES PER GAME
                po = .Data(15)
                tc = .Data(4)
                If tc > 0 Then
                    ' For team totals over all positions the per-game chances are divided by nine.
                    If glRep.Team And glRep.FPos = 0 Then
                        .Data(20) = po / tc / 9
                    Else
                        .Data(20) = po / tc
                    End If
                End If

                ' Team outs become innings only after the range rate above has used them as outs.
                If glRep.Team Then .Data(11) /= 3

                If glRep.FPos = 0 And glRep.Team Then
                    ' With all positions combined, team Data(4) and Data(10) are multiplied by
                    ' nine after the rates above used the unscaled values.
                    .Data(4) *= 9
                    .Data(10) *= 9
                End If

                Dim pUID As Integer = .Data(1)
                Dim tie As Integer = 0
                'FIELDER
                If glRep.Team Then
                    tie = b
                    'DOWNGRADE OR UPGRADE TO POSITION ONLY VS REAL PITCHER TEAM 'n POS
                ElseIf glData.TeamMenu = 3 And b = 0 Then
                    tie = glData.Team
                    pUID = glData.Team
                Else
                    'FIND THE fielder'S TEAM-P LEAGUE OR TEAMA AND GET TEAM-P
                    For t2 As Integer = 0 To 5
                        If glUIDDB(pUID).ReverseID_BID(t2) > 0 Then
                            ' Any TeamF below 3 accepts the first stored ID; the tie comes from
                            ' the batter ID arrays because reference fielding is read from
                            ' glBattersDB.
                            If glUIDDB(pUID).ReverseID_BT(t2) = glRep.TeamF - (glConfDB.Count - 1) Or glRep.TeamF < 3 Then
                                tie = glUIDDB(pUID).ReverseID_BID(t2)
                                Exit For
                            End If
                        End If
                    Next t2
                End If

                For n As Integer = 1 To 16
                    'TEAMS
                    If glRep.Team = True Or tie = 0 Or (glData.TeamMenu = 3 And b = 0) Then
                        If tie = 0 Then
                            'CURRENT TEAM
                            Select Case glRep.TeamF
                                'All Teams
                                Case 0
                                    ' Reference fielding for rows with tie 0 comes from team data
                                    ' at the chosen FPos: slot 0, one team or a conference sum.
                                    .Data(50 + n) = glTeamsDB(tie).Real_F(n, glRep.FPos)
                                    'Specific Teams
                                Case Is > glConfDB.Count - 1
                                    .Data(50 + n) = glTeamsDB(glRep.TeamF - (glConfDB.Count - 1)).Real_F(n, glRep.FPos)
                                    'Team Conference
                                Case Else
                                    Dim ttt As Integer = glTeamsDB.Count - 1
                                    For t As Integer = 1 To ttt
                                        If glTeamsDB(t).Conf = glRep.TeamF Then .Data(50 + n) += glTeamsDB(t).Real_F(n, glRep.FPos)
                                    Next t
                            End Select
                        Else
                            .Data(50 + n) = glTeamsDB(pUID).Real_F(n, glRep.FPos)
                        End If
                    Else
                        'TEAM SELECTED
                        If glRep.TeamF > 0 Then
                            ' Tied fielders read RealF_T or RealF_S at FPos from their batter
                            ' record.
                            .Data(50 + n) = glBattersDB(tie).Stats.RealF_T(n, glRep.FPos)
                            'ALL TEAMS
                        Else
                            .Data(50 + n) = glBattersDB(tie).Stats.RealF_S(n, glRep.FPos)
                        End If
                    End If
                Next n

                'TOTAL CHANCES
                .Data(65) = .Data(53) + .Data(54) + .Data(55)

                'FPct
                Dim tot1 As Single = .Data(53) + .Data(54)
                Dim tot2 As Single = .Data(65)
                ' Reference fielding share is 53 plus 54 over the total chances in 65.
                If tot2 > 0 Then .Data(58) = tot1 / tot2

                tot1 = .Data(53) + .Data(54)
                tot2 = .Data(51)

                'RF
                tot1 = .Data(53) + .Data(54)
                tot2 = .Data(52)
                ' Reference range is 53 plus 54 per Data(52), times nine.
                If tot2 > 0 Then .Data(60) = tot1 / tot2 * 9

                'CHANCES PER GAME
                tot1 = .Data(65)
                tot2 = .Data(51)
                If tot2 > 0 Then .Data(66) = tot1 / tot2

                'GAMES
                If glRep.Team And b > 0 Then
                    ' Games come from the filtered team count for team rows and from the tied
                    ' batter's Games for the rest.
                    .Data(67) = mTeamGames(pUID)
                Else
                    .Data(67) = glBattersDB(tie).Games
                End If

                'CHANCES
                .Data(65) = .Data(53) + .Data(54) + .Data(55)
                If .Data(51) > 0 Then .Data(66) = .Data(65) / .Data(51)
            End With
        Next b

    End Sub

    ''' <summary>
    ''' Finds the header and format strings for a report in statcat.xml. The entry id is built from
    ''' the report kind and breal, so report 2 with breal False looks for pitch-rep; the loop reads
    ''' entries until an id matches, and without a match the outputs hold the last entry read.
    ''' </summary>
    Public Sub GetReport(ByRef sHeader As String, ByRef sFormat As String, ByVal breal As Boolean, Optional ByVal OverRideReport As Integer = 0)
        Dim sRep As String = ""

        ' A nonzero OverRideReport takes precedence over glRep.Report.
        If OverRideReport = 0 Then OverRideReport = glRep.Report
        Select Case OverRideReport
            Case 1
                sRep = "bat-"
            Case 2
                sRep = "pitch-"
            Case 3
                sRep = "field-"
        End Select
        If breal = True Then
            sRep = sRep & "real"
        Else
            sRep = sRep & "rep"
        End If

        Dim xFile As New System.Xml.XmlTextReader(glPath & "data\statcat.xml")
        ' Setting XmlResolver to Nothing stops the reader from resolving external resources, and
        ' skipping whitespace keeps each Read on an element or text node.
        xFile.XmlResolver = Nothing
        xFile.WhitespaceHandling = System.Xml.WhitespaceHandling.None

        ' The two reads step past the nodes ahead of the first entry, so the first Read in the
        ' loop lands on an entry.
        xFile.Read()
        xFile.Read()

        While Not xFile.EOF
            xFile.Read()

            ' Reaching a node that is not a start element, such as the closing root tag, ends the
            ' search.
            If xFile.IsStartElement = False Then Exit While

            Dim xNode As String = xFile.GetAttribute("id")
            ' Moves from the entry onto its first child so ReadElementString can take title and
            ' then format in that order; the entry's children must appear in that order.
            xFile.Read()
            sHeader = xFile.ReadElementString("title")
            sFormat = xFile.ReadElementString("format")
            ' The outputs are set for every entry read, and the id test comes after the children
            ' are read, leaving the reader positioned for the next entry.
            If xNode = sRep Then Exit While

        End While

        xFile.Close()
    End Sub
    ''' <summary>
    ''' Reads the stats string for a report from reports_screen.xml, or reports_split.xml when
    ''' bSplit is set, matching ids batting, pitching or fielding with -real appended when bReal is
    ''' set. The scan works like GetReport and stops on the first matching id or after the last
    ''' entry.
    ''' </summary>
    Public Sub GetStats(ByRef sStats As String, ByVal bReal As Boolean, Optional ByVal bSplit As Boolean = False, Optional ByVal OverRideRep As Integer = 0)
        Dim sRep As String = ""

        If OverRideRep = 0 Then OverRideRep = glRep.Report
        Select Case OverRideRep
            Case 1
                sRep = "batting"
            Case 2
                sRep = "pitching"
            Case 3
                sRep = "fielding"
        End Select

        If bReal = True Then
            sRep = sRep & "-real"
        End If

        Dim xFile As System.Xml.XmlTextReader
        Dim sFile As String = glPath & "data\reports_screen.xml"
        ' bSplit only changes which file is scanned; the id format is the same in both.
        If bSplit = True Then sFile = glPath & "data\reports_split.xml"

        xFile = New System.Xml.XmlTextReader(sFile)
        xFile.XmlResolver = Nothing
        xFile.WhitespaceHandling = System.Xml.WhitespaceHandling.None

        xFile.Read()
        xFile.Read()

        While Not xFile.EOF
            xFile.Read()

            If xFile.IsStartElement = False Then Exit While

            Dim xNode As String = xFile.GetAttribute("id")
            xFile.Read()

            ' Each entry must have stats as its first child, and sStats is overwritten for every
            ' entry read.
            sStats = xFile.ReadElementString("stats")
            If xNode = sRep Then Exit While

        End While

        xFile.Close()
    End Sub

End Module
