''' <summary>
''' Archives the batting side of the game held in glGA(glData.RTSGame). ArchiveBatters walks both
''' sides: it adds each team's game line to league and team totals, then, once per distinct player,
''' adds his line to his player totals, his per-team totals and a per-game log, and marks him out
''' for the games in his Missed count. Every total goes through AddBatGameStat, which sums counting
''' stats into a Data(stat, split, conference) table and then recomputes the rate stats from the new
''' sums with the Calc functions. SaveBatStats must run before SaveBatLog for a player, because the
''' log copies rate stats from the glPStatsB row that SaveBatStats creates and updates.
''' </summary>
Module Archive_Batters
    Public Sub ArchiveBatters()
        ' Sides 0 and 1 are the two teams of the current game. Team totals are added first, so the
        ' batting average set at the end of this loop includes this game.
        For T As Integer = 0 To 1
            SaveBatStats_Team(T)
            Dim GameNo As Integer = fGetTeamGameNo(glGA(glData.RTSGame).Team(T).id, glGA(glData.RTSGame).id)
            ' One flag per UID, so a player who fills more than one BatStats slot is archived and
            ' marked out only once. UIDs must be below glUIDDB.Count.
            Dim BatUID(glUIDDB.Count - 1) As Boolean
            ' Slot 0 holds the team totals, which SaveBatStats_Team reads and whose AVG is set
            ' below, so players start at slot 1.
            For BatID As Integer = 1 To glGA(glData.RTSGame).Team(T).BatStats.Count - 1
                Dim UID = glBattersDB(glGA(glData.RTSGame).Team(T).BatRosterID(glGA(glData.RTSGame).Team(T).BatStats(BatID).id)).UID
                If BatUID(UID) = False Then
                    BatUID(UID) = True
                    '##### PLAYER BAT STATS #####
                    If glGA(glData.RTSGame).Team(T).BatStats(BatID).id > 0 Then
                        ' Order matters here: SaveBatStats finds or creates the player's glPStatsB
                        ' row and updates it, and SaveBatLog then copies rate stats from that row.
                        SaveBatStats(T, BatID, glGA(glData.RTSGame).Team(T).BatStats(BatID).id, GameNo)
                        SaveBatLog(T, BatID, glGA(glData.RTSGame).Team(T).BatStats(BatID).id)
                        SaveBatStats_Team_Player(T, BatID, glGA(glData.RTSGame).Team(T).BatStats(BatID).id)
                    End If
                    'ROSTER 25 INJURY
                    If glGA(glData.RTSGame).Team(T).BatStats(BatID).Missed > 0 Then
                        ' With the 25-man roster option on and outside an import, the result of
                        ' Roster25Injure replaces the missed-game count, and that count drives the
                        ' loop below.
                        If glSeasonOptions.Roster25 = True And Not glData.Import Then glGA(glData.RTSGame).Team(T).BatStats(BatID).Missed = Roster25Injure(BatID, T, glGA(glData.RTSGame).Team(T).BatStats(BatID).Missed)
                        For B As Integer = 1 To glGA(glData.RTSGame).Team(T).BatStats(BatID).Missed
                            ' DefChange starts at -1, which VB treats as True, so a player who
                            ' neither catches nor pitches is always marked out. CInt of a Boolean
                            ' gives -1 for True and 0 for False. When both checks apply, the
                            ' pitcher check overrides the catcher check.
                            Dim DefChange As Integer = -1
                            'CATCHER
                            If glBattersDB(glGA(glData.RTSGame).Team(T).BatRosterID(glGA(glData.RTSGame).Team(T).BatStats(BatID).id)).Fielding(2).Def > 0 Then DefChange = CInt(fCatcherOK(GameNo + B, glGA(glData.RTSGame).Team(T).id))
                            'UTILIY PITCHER
                            If glBattersDB(glGA(glData.RTSGame).Team(T).BatRosterID(glGA(glData.RTSGame).Team(T).BatStats(BatID).id)).Fielding(1).Def > 0 Then DefChange = CInt(fPitcherOK(GameNo + B, glGA(glData.RTSGame).Team(T).id))
                            ' Each missed game B marks game GameNo + B with status 3 in INJ column
                            ' 0 and takes one from InjAdj. Example: GameNo 40 with Missed 2
                            ' touches games 41 and 42, each only if the cover check for that game
                            ' passes.
                            If DefChange Then
                                glBattersDB(glGA(glData.RTSGame).Team(T).BatRosterID(glGA(glData.RTSGame).Team(T).BatStats(BatID).id)).Profile.INJ(GameNo + B, 0) = 3
                                glBattersDB(glGA(glData.RTSGame).Team(T).BatRosterID(glGA(glData.RTSGame).Team(T).BatStats(BatID).id)).InjAdj -= 1
                            End If
                        Next
                    End If
                End If
            Next
            '##### MERGE TEAM FOR BA #####
            Dim H As Single = glTStatsB(glGA(glData.RTSGame).Team(T).id).Data(6, 0, 0)
            ' The team batting average comes from this team's row in glTStatsB, split 0 and
            ' conference 0, which SaveBatStats_Team has already updated. With no at-bats, AVG is
            ' left unchanged.
            Dim ab As Single = glTStatsB(glGA(glData.RTSGame).Team(T).id).Data(4, 0, 0)
            If ab > 0 Then glGA(glData.RTSGame).Team(T).BatStats(0).AVG = H / ab
        Next
    End Sub
    '##### BAT LOG ######
    Public Sub SaveBatLog(iT As Integer, pNO As Integer, pID As Integer)
        ' Writes one glLogB row per player, game and side, and leaves at once if such a row
        ' already exists.
        Dim sUID As Integer = glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(pID)).UID
        ' The new log row is only added after the duplicate search below finds nothing.
        Dim Temp1 As New Def_Collections.c_Stats1_COL(65)
        'ARCHIVE FIND EXISTING LOG
        Dim G As Integer
        Dim BatProf As c_BatStats
        Dim GameLogCheck As Boolean = False
        ' Linear search over all log rows for a match on game id (Data 1), UID (Data 2) and team
        ' side (Data 53). Row 0 is skipped.
        For L As Integer = 1 To glLogB.Count - 1
            Dim L1 = glLogB(L)
            If L1.Data(1) = glGA(glData.RTSGame).id Then
                If L1.Data(2) = sUID Then
                    If L1.Data(53) = iT Then
                        GameLogCheck = True
                        Exit For
                    End If
                End If
            End If
        Next
        '##### GAME LOG CHECK #####
        If GameLogCheck Then Exit Sub
        '##### SAVE #####
        glLogB.Add(Temp1)
        'INDEX
        If glLogB_Index(sUID).Data(0) < 200 Then glLogB_Index(sUID).Data(0) += 1.0F
        ' glLogB_Index(sUID).Data(0) is the player's log count, capped at 200, and slots 1 to the
        ' count hold row numbers in glLogB. Once the count is 200, each new game overwrites slot
        ' 200: a count of 199 becomes 200 with slot 200 pointing at the new row, and the next game
        ' replaces that pointer.
        glLogB_Index(sUID).Data(CInt(glLogB_Index(sUID).Data(0))) = glLogB.Count - 1
        '####
        G = glUIDDB(sUID).BatID
        BatProf = glGA(glData.RTSGame).Team(iT).BatStats(pNO)
        With glLogB(glLogB.Count - 1)
            .Data(1) = glGA(glData.RTSGame).id
            .Data(2) = sUID
            .Data(53) = iT
            ' Data 54 is the inning entered and Data 55 the inning left. Starters keep 54 at 0,
            ' and 55 defaults to the game's inn_2020 value. Slots above 9 look up their entry
            ' inning, and a positive result from fFindBatOut replaces the exit inning.
            .Data(54) = 0
            .Data(55) = glGA(glData.RTSGame).inn_2020
            If pNO > 9 Then .Data(54) = fFindBatIn(pID, iT, sUID)
            Dim out As Integer = fFindBatOut(pNO, iT, sUID)
            If out > 0 Then .Data(55) = out
            ' Plate appearances are AB + BB + HBP + SF + SH + CIPA, e.g. 4 + 1 + 0 + 1 + 0 + 0 =
            ' 6. The counting stats below use the same Data indices as the tables AddBatGameStat
            ' fills.
            .Data(25) = BatProf.AB(0) + BatProf.BB(0) + BatProf.HBP(0) + BatProf.sF(0) + BatProf.sH(0) + BatProf.CIPA
            .Data(4) = BatProf.AB(0)
            .Data(5) = BatProf.Runs(0)
            .Data(6) = BatProf.Hits(0, 0)
            .Data(7) = BatProf.Hits(2, 0)
            .Data(8) = BatProf.Hits(3, 0)
            .Data(9) = BatProf.Hits(4, 0)
            .Data(10) = BatProf.RBI(0)
            .Data(13) = BatProf.BB(0)
            .Data(21) = BatProf.IBB(0)
            .Data(14) = BatProf.k(0)
            .Data(22) = BatProf.HBP(0)
            .Data(19) = BatProf.sH(0)
            .Data(20) = BatProf.sF(0)
            .Data(23) = BatProf.GDP(0)
            .Data(11) = BatProf.sB(0)
            .Data(12) = BatProf.CS(0)
            ' Slots 15 (BA), 16 (OBP), 24 (OBP + SLG) and 17 (SLG) take the player's running
            ' totals from split 0, conference 0, not this game's figures.
            .Data(15) = glPStatsB(G).Data(15, 0, 0)
            .Data(16) = glPStatsB(G).Data(16, 0, 0)
            .Data(24) = glPStatsB(G).Data(24, 0, 0)
            .Data(17) = glPStatsB(G).Data(17, 0, 0)
            ' Batting-order spot from the first play where this slot batted, or 0 if he never came
            ' up.
            .Data(29) = fFindBOP(pNO, iT)
            .Data(36) = BatProf.MVP
            ' PosString entries 0 to 5 go to Data 30 to 35.
            For P As Integer = 0 To 5
                .Data(30 + P) = BatProf.Field.PosString(P)
            Next
        End With
    End Sub
    '##### BATTING #####
    Public Sub SaveBatStats_Team(iT As Integer)
        ' Adds the team's game line (BatStats slot 0) to glTStatsB twelve times: three splits, two
        ' conference columns and two rows.
        Dim teamID As Integer = glGA(glData.RTSGame).Team(iT).id
        Dim confID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(iT).id).Conf
        Dim batProf As c_BatStats = glGA(glData.RTSGame).Team(iT).BatStats(0)
        ' Pass 0 uses the team's own conference column, and pass 1 uses the overall column 0.
        For dH As Integer = 0 To 1
            If dH = 1 Then confID = 0

            For PX As Integer = 0 To 2
                ' Lg 1 writes to row 0, the all-teams total, and Lg 2 writes to the team's own
                ' row, indexed by team id.
                For Lg As Integer = 1 To 2
                    Dim T As Integer = teamID
                    If Lg = 1 Then T = 0
                    AddBatGameStat(glTStatsB(T), batProf, PX, confID, iT, T)
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Hits (Data 6) over at-bats (Data 4), or 0 with no at-bats. For example, 30 hits in 100
    ''' at-bats gives .300.
    ''' </summary>
    Public Function CalcBA(ByRef Stats As Def_Collections.c_Stats3_COL, Pitcher As Integer, Conf As Integer) As Single
        Dim BA As Single = 0
        Dim H As Single = Stats.Data(6, Pitcher, Conf)
        Dim AB As Single = Stats.Data(4, Pitcher, Conf)
        If AB > 0 Then BA = H / AB
        Return BA
    End Function
    ''' <summary>
    ''' (H + BB + HBP) / (AB + BB + SF + HBP), or 0 when the divisor is 0. Example: 30 + 10 + 2 = 42
    ''' over 100 + 10 + 3 + 2 = 115 gives about .365. With SFasSH on, sacrifice flies are kept in
    ''' slot 19, so they drop out of this divisor.
    ''' </summary>
    Public Function CalcOBP(ByRef Stats As Def_Collections.c_Stats3_COL, Pitcher As Integer, Conf As Integer) As Single
        Dim OBP As Single = 0
        Dim H As Single = Stats.Data(6, Pitcher, Conf) + Stats.Data(13, Pitcher, Conf) + Stats.Data(22, Pitcher, Conf)
        Dim AB As Single = Stats.Data(4, Pitcher, Conf) + Stats.Data(13, Pitcher, Conf) + Stats.Data(20, Pitcher, Conf) + Stats.Data(22, Pitcher, Conf)
        If AB > 0 Then OBP = H / AB
        Return OBP
    End Function
    ''' <summary>
    ''' Singles are hits less doubles, triples and homers, and total bases weight the four hit types
    ''' 1 to 4. Example: 30 hits with 6 doubles, 1 triple and 4 homers gives 19 singles and 19 + 12
    ''' + 3 + 16 = 50.
    ''' </summary>
    Public Function CalcTB(ByRef Stats As Def_Collections.c_Stats3_COL, Pitcher As Integer, Conf As Integer) As Single
        Dim Singles As Integer = Stats.Data(6, Pitcher, Conf) - Stats.Data(7, Pitcher, Conf) - Stats.Data(8, Pitcher, Conf) - Stats.Data(9, Pitcher, Conf)
        Return Singles + Stats.Data(7, Pitcher, Conf) * 2 + Stats.Data(8, Pitcher, Conf) * 3 + Stats.Data(9, Pitcher, Conf) * 4
    End Function
    ''' <summary>
    ''' Reads total bases from slot 18, so the CalcTB result must be stored there first. For
    ''' example, 50 bases in 100 at-bats gives .500.
    ''' </summary>
    Public Function CalcSLG(ByRef Stats As Def_Collections.c_Stats3_COL, Pitcher As Integer, Conf As Integer) As Single
        Dim SLG As Single = 0
        Dim TB As Single = Stats.Data(18, Pitcher, Conf)
        Dim AB As Single = Stats.Data(4, Pitcher, Conf)
        If AB > 0 Then SLG = TB / AB
        Return SLG
    End Function
    ''' <summary>
    ''' (H + BB) × TB / (AB + BB), using slot 18 for total bases. Example: (30 + 10) × 50 / 110 ≈
    ''' 18.2.
    ''' </summary>
    Public Function CalcRC(ByRef Stats As Def_Collections.c_Stats3_COL, Pitcher As Integer, Conf As Integer) As Single
        Dim RC As Single = 0
        Dim num As Single = (Stats.Data(6, Pitcher, Conf) + Stats.Data(13, Pitcher, Conf)) * Stats.Data(18, Pitcher, Conf)
        Dim den As Single = Stats.Data(4, Pitcher, Conf) + Stats.Data(13, Pitcher, Conf)
        If den > 0 Then RC = num / den
        Return RC
    End Function
    ''' <summary>
    ''' Slot 27 divided by the games in slot 3, so CalcRC must be stored first. For example, 18.2
    ''' over 25 games gives about 0.73.
    ''' </summary>
    Public Function CalcRCG(ByRef Stats As Def_Collections.c_Stats3_COL, Pitcher As Integer, Conf As Integer) As Single
        Dim RC As Single = 0
        Dim num As Single = Stats.Data(27, Pitcher, Conf)
        Dim den As Single = Stats.Data(3, Pitcher, Conf)
        If den > 0 Then RC = num / den
        Return RC
    End Function
    ''' <summary>
    ''' Steals over steal attempts, or 0 with no attempts. For example, 8 steals and 2 caught gives
    ''' .800.
    ''' </summary>
    Public Function CalcSBPct(ByRef Stats As Def_Collections.c_Stats3_COL, Pitcher As Integer, Conf As Integer) As Single
        Dim SBP As Single = 0
        Dim num As Single = Stats.Data(11, Pitcher, Conf)
        Dim den As Single = Stats.Data(11, Pitcher, Conf) + Stats.Data(12, Pitcher, Conf)
        If den > 0 Then SBP = num / den
        Return SBP
    End Function
    ''' <summary>
    ''' Adds one game's line for split Pitcher into column Conf of Stats and counts one more game in
    ''' slot 3. Counting stats are summed, while rate stats are recomputed from the new sums, so
    ''' after each call they match the totals.
    ''' </summary>
    Public Sub AddBatGameStat(ByRef Stats As Def_Collections.c_Stats3_COL, ByRef GameStats As c_BatStats, Pitcher As Integer, Conf As Integer, Team As Integer, Spot As Integer)
        With Stats
            .Data(3, Pitcher, Conf) += 1
            .Data(4, Pitcher, Conf) += GameStats.AB(Pitcher)
            .Data(5, Pitcher, Conf) += GameStats.Runs(Pitcher)
            .Data(6, Pitcher, Conf) += GameStats.Hits(0, Pitcher)
            .Data(7, Pitcher, Conf) += GameStats.Hits(2, Pitcher)
            .Data(8, Pitcher, Conf) += GameStats.Hits(3, Pitcher)
            .Data(9, Pitcher, Conf) += GameStats.Hits(4, Pitcher)
            .Data(10, Pitcher, Conf) += GameStats.RBI(Pitcher)
            .Data(11, Pitcher, Conf) += GameStats.sB(Pitcher)
            .Data(12, Pitcher, Conf) += GameStats.CS(Pitcher)
            .Data(13, Pitcher, Conf) += GameStats.BB(Pitcher)
            .Data(14, Pitcher, Conf) += GameStats.k(Pitcher)
            .Data(19, Pitcher, Conf) += GameStats.sH(Pitcher)
            ' With SFasSH on, sacrifice flies are added to sacrifice hits (19) and slot 20 does
            ' not grow.
            If glSeasonOptions.SFasSH Then
                .Data(19, Pitcher, Conf) += GameStats.sF(Pitcher)
            Else
                .Data(20, Pitcher, Conf) += GameStats.sF(Pitcher)
            End If
            .Data(21, Pitcher, Conf) += GameStats.IBB(Pitcher)
            .Data(22, Pitcher, Conf) += GameStats.HBP(Pitcher)
            .Data(23, Pitcher, Conf) += GameStats.GDP(Pitcher)
            ' Order matters: TB (18) must be set before SLG (17) and RC (27), RC before RC per
            ' game (28), and CIPA (45) before plate appearances (25).
            .Data(15, Pitcher, Conf) = CalcBA(Stats, Pitcher, Conf)
            .Data(16, Pitcher, Conf) = CalcOBP(Stats, Pitcher, Conf)
            .Data(18, Pitcher, Conf) = CalcTB(Stats, Pitcher, Conf)
            .Data(17, Pitcher, Conf) = CalcSLG(Stats, Pitcher, Conf)
            .Data(45, Pitcher, Conf) += GameStats.CIPA
            ' Slot 24 is OBP plus SLG, and slot 25 sums CIPA, AB, BB, HBP, SH and SF.
            .Data(24, Pitcher, Conf) = .Data(16, Pitcher, Conf) + .Data(17, Pitcher, Conf)
            .Data(25, Pitcher, Conf) = .Data(45, Pitcher, Conf) + .Data(4, Pitcher, Conf) + .Data(13, Pitcher, Conf) + .Data(22, Pitcher, Conf) + .Data(19, Pitcher, Conf) + .Data(20, Pitcher, Conf)
            ' Slot 26 = AB − H + CS + GDP + SH + SF, e.g. 4 − 1 + 0 + 1 + 0 + 1 = 5.
            .Data(26, Pitcher, Conf) = .Data(4, Pitcher, Conf)
            .Data(26, Pitcher, Conf) -= .Data(6, Pitcher, Conf)
            .Data(26, Pitcher, Conf) += .Data(12, Pitcher, Conf)
            .Data(26, Pitcher, Conf) += .Data(23, Pitcher, Conf)
            .Data(26, Pitcher, Conf) += .Data(19, Pitcher, Conf)
            .Data(26, Pitcher, Conf) += .Data(20, Pitcher, Conf)
            .Data(27, Pitcher, Conf) = CalcRC(Stats, Pitcher, Conf)
            .Data(28, Pitcher, Conf) = CalcRCG(Stats, Pitcher, Conf)
            .Data(29, Pitcher, Conf) = CalcSBPct(Stats, Pitcher, Conf)
        End With
    End Sub
    '### Batting Indiviudal
    Public Sub SaveBatStats(iT As Integer, pNO As Integer, pID As Integer, Game As Integer)
        Dim sUID As Integer = glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(pID)).UID
        ' Games(0) is the player's game-log count, and G is the next slot.
        Dim G As Integer = CInt(glGameLog_B(sUID).Games(0) + 1.0F)
        ' The game key is team id × 10000 + game id, e.g. team 12 and game 345 give 120345. Keys
        ' stay distinct only while game ids are below 10000.
        Dim dDate As Long = glGA(glData.RTSGame).Team(iT).id * 10000L + glGA(glData.RTSGame).id
        ' Keys are stored in slots 1 to 199 only. From slot 200 on, the count still rises, but no
        ' key is stored and the duplicate check does not run.
        If G < 200 Then
            ' A prior slot holding this game means it was already archived for the player. Leaving
            ' here also skips the season totals and highlights.
            If G > 1 AndAlso glGameLog_B(sUID).Games(G - 1) = dDate Then Exit Sub
            glGameLog_B(sUID).Games(G) = dDate
        End If
        '####
        glGameLog_B(sUID).Games(0) = G
        ' This sum is plate appearances without CIPA: AB + BB + HBP + SH + SF. INJ column 1 stores
        ' this game's plate appearances or at-bats, chosen by the user option. Column 0 holds the
        ' status that ArchiveBatters sets to 3 and the availability checks read.
        Dim AB As Integer
        With glGA(glData.RTSGame).Team(iT).BatStats(pNO)
            AB = .AB(0)
            AB += .BB(0)
            AB += .HBP(0)
            AB += .sH(0)
            AB += .sF(0)
        End With
        'USE PA INSTEAD OF AB?
        If glUserOptions.UsePA Then
            glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(pID)).Profile.INJ(Game, 1) = AB
        Else
            glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(pID)).Profile.INJ(Game, 1) = glGA(glData.RTSGame).Team(iT).BatStats(pNO).AB(0)
        End If
        '##### SUMMARY BOX #####
        Dim G1 As Integer = glUIDDB(sUID).BatID
        ' BatID 0 means the player has no glPStatsB row yet, so a row is added and its index
        ' stored.
        If G1 = 0 Then
            glPStatsB.Add(New Def_Collections.c_Stats3_COL(45, 2, glConfDB.Count - 1))
            G1 = glPStatsB.Count - 1
            glUIDDB(sUID).BatID = G1
        End If
        With glGA(glData.RTSGame).Team(iT).BatStats(pNO)

            ' Hitting streak: a hitless game with at least one at-bat ends it. A game with a hit
            ' extends it, and when the count was 0 it also records the starting game id and team.
            ' A game with no at-bats and no hits, such as walks only, leaves the streak as is.
            If .Hits(0, 0) = 0 And .AB(0) > 0 Then
                StopStreak(sUID, glGA(glData.RTSGame).Team(iT).id)
            ElseIf .Hits(0, 0) > 0 Then
                If glBatStreaksDB(sUID).Data(2) = 0 Then
                    glBatStreaksDB(sUID).Data(0) = glGA(glData.RTSGame).id
                    glBatStreaksDB(sUID).Data(1) = glGA(glData.RTSGame).Team(iT).id
                End If
                glBatStreaksDB(sUID).Data(2) += 1
            End If
            ' Fielding highlights need more than 2 errors, more than 4 steals or more than 2
            ' caught stealing when the first listed position is 2 (catcher), more than 4 double
            ' plays, or more than 2 assists from positions 7 to 9.
            If .Field.FError(0) > 2 Then
                Highlight3Errors(glGA(glData.RTSGame).Team(iT).id, .Field.FError(0), sUID)
                HighlightFieldStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            If .Field.sB > 4 AndAlso .Field.PosString(0) = 2 Then
                Highlight5SB(glGA(glData.RTSGame).Team(iT).id, .Field.sB, sUID)
                HighlightCatcherStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            If .Field.CS > 2 AndAlso .Field.PosString(0) = 2 Then
                Highlight3CS(glGA(glData.RTSGame).Team(iT).id, .Field.CS, sUID)
                HighlightCatcherStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            If .Field.DP(0) > 4 Then
                Highlight5DP(glGA(glData.RTSGame).Team(iT).id, .Field.DP(0), sUID)
                HighlightFieldStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            If .Field.Assist(7) + .Field.Assist(8) + .Field.Assist(9) > 2 Then
                Highlight3Assists(glGA(glData.RTSGame).Team(iT).id, .Field.Assist(7) + .Field.Assist(8) + .Field.Assist(9), sUID)
                HighlightFieldStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            ' Batting highlights need 5+ hits, 3+ doubles, 2+ triples, 3+ homers or 6+ RBI. Three
            ' homers fire both Highlight3HR and HighlightMultiHR, and a game that passes several
            ' thresholds calls HighlightBatStats once for each.
            If .Hits(0, 0) > 4 Then
                Highlight5Hits(glGA(glData.RTSGame).Team(iT).id, .Hits(0, 0), sUID)
                HighlightBatStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            If .Hits(2, 0) > 2 Then
                Highlight3Doubles(glGA(glData.RTSGame).Team(iT).id, .Hits(2, 0), sUID)
                HighlightBatStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            If .Hits(3, 0) > 1 Then
                Highlight2Triples(glGA(glData.RTSGame).Team(iT).id, .Hits(3, 0), sUID)
                HighlightBatStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            If .Hits(4, 0) > 2 Then
                Highlight3HR(glGA(glData.RTSGame).Team(iT).id, .Hits(4, 0), sUID)
                HighlightBatStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            If .Hits(4, 0) > 1 Then
                HighlightMultiHR(glGA(glData.RTSGame).Team(iT).id, .Hits(4, 0), sUID)
            End If
            If .RBI(0) > 5 Then
                Highlight6RBI(glGA(glData.RTSGame).Team(iT).id, .RBI(0), sUID)
                HighlightBatStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
            End If
            ' Cycle: at least one single (hits less extra-base hits) plus at least one double,
            ' triple and homer. For example, 4 hits with one of each pass.
            If .Hits(0, 0) - .Hits(2, 0) - .Hits(3, 0) - .Hits(4, 0) > 0 Then
                If .Hits(2, 0) > 0 AndAlso .Hits(3, 0) > 0 AndAlso .Hits(4, 0) > 0 Then
                    HighlightCycle(glGA(glData.RTSGame).Team(iT).id, .Hits(0, 0), sUID)
                    HighlightBatStats(glGA(glData.RTSGame).Team(iT).BatStats(pNO))
                End If
            End If

        End With
        ' Same pattern as SaveBatStats_Team: pass 0 adds to the team's conference column and pass
        ' 1 to column 0, each over splits 0 to 2. Slot 1 tags each cell with the UID.
        Dim conf As Integer = glTeamsDB(glGA(glData.RTSGame).Team(iT).id).Conf
        For dH As Integer = 0 To 1
            If dH = 1 Then conf = 0
            For T As Integer = 0 To 2
                glPStatsB(G1).Data(1, T, conf) = sUID
                Dim Zero As Boolean = False
                If Not Zero Then AddBatGameStat(glPStatsB(G1), glGA(glData.RTSGame).Team(iT).BatStats(pNO), T, conf, iT, G1)
                ' Once the split-0, conference-0 totals include this game, the running figures are
                ' copied back into the game's BatStats slot.
                If conf = 0 And T = 0 Then
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).Cum_2B = glPStatsB(G1).Data(7, T, conf)
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).Cum_3B = glPStatsB(G1).Data(8, T, conf)
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).Cum_HR = glPStatsB(G1).Data(9, T, conf)
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).Cum_RBI = glPStatsB(G1).Data(10, T, conf)
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).Cum_SB = glPStatsB(G1).Data(11, T, conf)
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).Cum_CS = glPStatsB(G1).Data(12, T, conf)
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).Cum_Runs = glPStatsB(G1).Data(5, T, conf)
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).AVG = glPStatsB(G1).Data(15, T, conf)
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).OBP = glPStatsB(G1).Data(16, T, conf)
                    glGA(glData.RTSGame).Team(iT).BatStats(pNO).SLG = glPStatsB(G1).Data(17, T, conf)
                End If
            Next
        Next
    End Sub
    Public Sub SaveBatStats_Team_Player(iT As Integer, pNO As Integer, pID As Integer)
        Dim sUID As Integer = glBattersDB(glGA(glData.RTSGame).Team(iT).BatRosterID(pID)).UID
        Dim sTeam As Integer = glGA(glData.RTSGame).Team(iT).id
        ' TeamBT holds up to six team ids and TeamBS their row numbers in glPTStatsB, filled in
        ' order. The first matching slot is used; failing that, the first empty (0) slot gets a
        ' new row. If all six hold other teams, G stays 0 and the game goes into row 0.
        Dim G As Integer = 0
        For T As Integer = 0 To 5
            If glUIDDB(sUID).TeamBT(T) = sTeam Then
                G = glUIDDB(sUID).TeamBS(T)
                Exit For
            ElseIf glUIDDB(sUID).TeamBT(T) = 0 Then
                glPTStatsB.Add(New Def_Collections.c_Stats3_COL(45, 2, glConfDB.Count - 1))
                G = glPTStatsB.Count - 1
                glUIDDB(sUID).TeamBT(T) = sTeam
                glUIDDB(sUID).TeamBS(T) = G
                Exit For
            End If
        Next
        ' Adds the game to both conference columns over splits 0 to 2, tagging each cell with the
        ' UID (slot 1) and the team id (slot 2).
        Dim Conf As Integer = glTeamsDB(glGA(glData.RTSGame).Team(iT).id).Conf
        For dH As Integer = 0 To 1
            If dH = 1 Then Conf = 0
            For A As Integer = 0 To 2
                glPTStatsB(G).Data(1, A, Conf) = sUID
                glPTStatsB(G).Data(2, A, Conf) = glGA(glData.RTSGame).Team(iT).id
                AddBatGameStat(glPTStatsB(G), glGA(glData.RTSGame).Team(iT).BatStats(pNO), A, Conf, iT, G)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Counts points over team sT's pitchers for game sG: one for Starter(sG) = 1 and one for
    ''' FAT_Starter(sG) = 0, so one pitcher can score two. Returns True once the count passes 1,
    ''' e.g. two pitchers with one point each, or one pitcher with both.
    ''' </summary>
    Public Function fPitcherOK(sG As Integer, sT As Integer) As Boolean
        Dim DayPitch As Integer = 0
        For P As Integer = 1 To glPitchersDB.Count - 1
            If glPitchersDB(P).Team = sT Then
                If glPitchersDB(P).Profile.Starter(sG) = 1 Then DayPitch += 1
                If glPitchersDB(P).Profile.FAT_Starter(sG) = 0 Then DayPitch += 1
                If DayPitch > 1 Then Exit For
            End If
        Next
        If DayPitch > 1 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' True when at least two of team sT's batters with a catcher rating (Fielding(2).Def &gt; 0)
    ''' have INJ status at or below 0 for game sG. The player being checked counts too if his own
    ''' status qualifies.
    ''' </summary>
    Public Function fCatcherOK(sG As Integer, sT As Integer) As Boolean
        Dim DayCatch As Integer = 0
        For B As Integer = 1 To glBattersDB.Count - 1
            If glBattersDB(B).Team = sT Then
                If glBattersDB(B).Fielding(2).Def > 0 Then
                    If glBattersDB(B).Profile.INJ(sG, 0) <= 0 Then
                        DayCatch += 1
                        If DayCatch > 1 Then Exit For
                    End If
                End If
            End If
        Next
        If DayCatch > 1 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' The same two-player test as fCatcherOK, for any fielding position sPos.
    ''' </summary>
    Public Function fPosMOK(sG As Integer, sT As Integer, sPos As Integer) As Boolean
        Dim DayCatch As Integer = 0
        For B As Integer = 1 To glBattersDB.Count - 1
            If glBattersDB(B).Team = sT Then
                If glBattersDB(B).Fielding(sPos).Def > 0 Then
                    If glBattersDB(B).Profile.INJ(sG, 0) <= 0 Then
                        DayCatch += 1
                        If DayCatch > 1 Then Exit For
                    End If
                End If
            End If
        Next
        If DayCatch > 1 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' True when at least 10 of team sT's pitchers have INJ status at or below 0 for game sG. The
    ''' scan stops at the tenth.
    ''' </summary>
    Public Function fPitcher25OK(sG As Integer, sT As Integer) As Boolean
        Dim PNum As Integer = 0
        For P As Integer = 1 To glPitchersDB.Count - 1
            If glPitchersDB(P).Team = sT Then
                If glPitchersDB(P).Profile.INJ(sG, 0) <= 0 Then
                    PNum += 1
                    If PNum >= 10 Then Exit For
                End If
            End If
        Next
        If PNum >= 10 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Returns BatterUp from the first play-by-play entry, starting at 1, where slot sP of side sT
    ''' batted, or 0 if there is none.
    ''' </summary>
    Public Function fFindBOP(sP As Integer, sT As Integer) As Integer
        Dim BOP As Integer = 0
        For PBP As Integer = 1 To glGA(glData.RTSGame).PBP.Count - 1
            If glGA(glData.RTSGame).PBP(PBP).Batter = sP AndAlso glGA(glData.RTSGame).PBP(PBP).BatTeam = sT Then
                BOP = glGA(glData.RTSGame).PBP(PBP).BatterUp
                Exit For
            End If
        Next

        Return BOP
    End Function
    ''' <summary>
    ''' Each play's Subs(sT) string is a run of 10-character records: character 1 is the type, 3–4
    ''' the inning, 5–6 a player field, 7–8 a pitching roster spot and 9–10 an id; character 2 is
    ''' not read. Types 1, 2 and 4 match when the player field equals sP, the roster id passed in.
    ''' Type 3 matches when the pitcher at that spot has UID sUID.
    ''' </summary>
    Public Function fFindBatIn(sP As Integer, sT As Integer, sUID As Integer) As Integer
        Dim Inn As Integer = 0
        For PBP As Integer = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(PBP)
                Dim DHSub As String = .Subs(sT)
                Dim Num As Integer = Len(DHSub) / 10
                If Num > 0 Then
                    For S As Integer = 1 To Num
                        Dim Temp As String = Mid(DHSub, 1 + (S - 1) * 10, 10)
                        Dim DHType As Integer = Val(Mid(Temp, 1, 1))
                        Dim Innp As Integer = Val(Mid(Temp, 3, 2))
                        Dim Pos As Integer = Val(Mid(Temp, 5, 2))
                        Dim Spot As Integer = Val(Mid(Temp, 7, 2))
                        Dim uID As Integer = Val(Mid(Temp, 9, 2))
                        Select Case DHType
                            Case 1, 2, 4
                                ' Example: a type-2 record with "05" in characters 3–4 and "12" in
                                ' 5–6 gives roster id 12 an entry inning of 5. The first match
                                ' ends the record loop and, since it is above 0, the play scan
                                ' too.
                                If Pos = sP Then Inn = Innp : GoTo Nextit
                            Case 3
                                Dim DHuID As Integer = glPitchersDB(glGA(glData.RTSGame).Team(sT).PitchRosterID(Spot)).UID
                                If DHuID = sUID Then Inn = Innp : Exit For
                        End Select
                    Next
Nextit:
                End If
                If Inn > 0 Then Exit For
            End With
        Next
        Return Inn
    End Function
    Public Function fFindBatOut(sP As Integer, sT As Integer, sUID As Integer) As Integer
        Dim Inn As Integer = 0
        ' BoxOrder is a string of two-digit slot numbers. A player leaves in the inning when the
        ' player of the next listed slot entered, provided that slot is above 9. The last listed
        ' slot, or one followed by a slot below 10, returns 0.
        For B1 As Integer = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2
            If sP = Val(Mid(glGA(glData.RTSGame).Team(sT).BoxOrder, 1 + (B1 - 1) * 2, 2)) Then
                If B1 = Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2 Then Inn = 0 : Exit For
                Dim B2 As Integer = Val(Mid(glGA(glData.RTSGame).Team(sT).BoxOrder, 1 + (B1) * 2, 2))
                If B2 < 10 Then Inn = 0 : Exit For
                Dim uID As Integer = glGA(glData.RTSGame).Team(sT).BatStats(B2).id
                uID = glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(uID)).UID
                ' The play scan does not stop at a match, so a later matching record overwrites an
                ' inning found earlier.
                For PBP As Integer = 1 To glGA(glData.RTSGame).PBP.Count - 1
                    With glGA(glData.RTSGame).PBP(PBP)
                        Dim DHSub As String = .Subs(sT)
                        Dim Num As Integer = Len(DHSub) / 10
                        If Num > 0 Then
                            For S As Integer = 1 To Num
                                Dim Temp As String = Mid(DHSub, 1 + (S - 1) * 10, 10)
                                Dim DHType As Integer = Val(Mid(Temp, 1, 1))
                                Dim Innp As Integer = Val(Mid(Temp, 3, 2))
                                Dim Pos As Integer = Val(Mid(Temp, 5, 2))
                                Dim Spot As Integer = Val(Mid(Temp, 7, 2))
                                Dim SubID As Integer = Val(Mid(Temp, 9, 2))
                                Select Case DHType
                                    Case 1, 2, 4
                                        ' For types 1, 2 and 4 the player field indexes the
                                        ' batting roster; for type 3 the spot indexes the pitching
                                        ' roster.
                                        Dim DHuID As Integer = glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(Pos)).UID
                                        If DHuID = uID Then
                                            Inn = Innp
                                            ' When the matching play starts a new half-inning (its
                                            ' inning or batting side differs from the previous
                                            ' play), the replacement came in between innings, so
                                            ' the exit inning is one less. For example, a record
                                            ' for inning 6 on such a play returns 5.
                                            If PBP > 0 Then
                                                If Not .Inns = glGA(glData.RTSGame).PBP(PBP - 1).Inns Or Not .BatTeam = glGA(glData.RTSGame).PBP(PBP - 1).BatTeam Then Inn -= 1
                                            End If
                                            GoTo Nextit
                                        End If
                                    Case 3
                                        Dim DHuID As Integer = glPitchersDB(glGA(glData.RTSGame).Team(sT).PitchRosterID(Spot)).UID
                                        If DHuID = uID Then
                                            Inn = Innp
                                            If PBP > 0 Then
                                                If Not .Inns = glGA(glData.RTSGame).PBP(PBP - 1).Inns Or Not .BatTeam = glGA(glData.RTSGame).PBP(PBP - 1).BatTeam Then Inn -= 1
                                            End If
                                            Exit For
                                        End If
                                End Select
                            Next
Nextit:
                        End If
                    End With
                Next
            End If
        Next
        Return Inn
    End Function

End Module
