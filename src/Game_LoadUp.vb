''' <summary>
''' Prepares one simulated game from the season databases, keeping its state in glGame and glGA at
''' index glData.RTSGame. ClearGameForStart builds fresh records and puts one blank entry at index 0
''' of every roster and stats list. Because of that entry, later loops run from 1 to Count - 1, and
''' each game roster (glTeam BatRoster and PitchRoster) stays index-aligned with the database
''' indexes in glGA BatRosterID and PitchRosterID. SetGameStuff and LoadUpGame then fill in ids,
''' innings, DH, teams, park and rosters, and mark near-term starters and closers. Once lineups and
''' pitchers are chosen, SetUpGameRLU builds the batting and pitching stat rows and reruns the
''' starter and closer steps. Most routines read the team ids that SetGameStuff sets, so it runs
''' before them.
''' </summary>
Module Game_LoadUp
    ''' <summary>
    ''' Creates fresh game and archive records for slot GameNO. When GameNO is 0, glGA and glGame
    ''' are emptied first, so the records appended here land at index 0. For any other GameNO the
    ''' records are appended and then addressed by GameNO, which only lines up when each list
    ''' already holds exactly GameNO entries.
    ''' </summary>
    Sub ClearGameForStart(bGame As Boolean, GameNO As Integer)

10:     If GameNO = 0 Then
11:         glGA.Clear()
12:         glGame.Clear()
        End If

20:     glData.RTSGame = GameNO

30:     glGame.Add(New c_Game)
40:     glGame(glData.RTSGame).AutoContinue = False
50:     glGame(glData.RTSGame).pitch = New c_Pitch

60:     glGame(glData.RTSGame).ThisPBP = New c_PBP
70:     glGA.Add(New c_GA)

80:     glGame(glData.RTSGame).Starters = New c_Starters
90:     glGame(glData.RTSGame).CountAB = 1
100:    glGA(glData.RTSGame).PBP.Clear()
110:    Dim PBP As New c_PBP
120:    glGA(glData.RTSGame).PBP.Add(PBP)
130:    glGA(glData.RTSGame).inn_2020 = 1

        ' For each side (0 and 1), every per-game list gets exactly one index-0 entry, so index 1
        ' is the first real batter, pitcher or stats row. The index-0 BatStats row, with its own
        ' c_FieldStats, is the row that AddFielderStarts adds every starter's start into. InnScore
        ' starts with two zeros, and BatterUp and PitcherUp start at 1, the first real row.
        Dim kkT As Integer, kkB As c_BatStats
140:    For kkT = 0 To 1
150:        glGame(glData.RTSGame).Team(kkT) = New c_GameTeam
160:        glGame(glData.RTSGame).glTeam(kkT) = New c_glTeam
170:        glGA(glData.RTSGame).Team(kkT) = New c_GATeam
180:        glGA(glData.RTSGame).Team(kkT).InnScore.Add(0)
190:        glGA(glData.RTSGame).Team(kkT).InnScore.Add(0)

200:        glGame(glData.RTSGame).Team(kkT).BatterUp = 1
210:        glGame(glData.RTSGame).Team(kkT).PitcherUp = 1
220:        glGame(glData.RTSGame).Mode(kkT) = 0
230:        glGame(glData.RTSGame).glTeam(kkT).BatRoster.Clear()
240:        glGame(glData.RTSGame).glTeam(kkT).BatRoster.Add(New c_BattersG)
250:        glGame(glData.RTSGame).glTeam(kkT).PitchRoster.Clear()
260:        glGame(glData.RTSGame).glTeam(kkT).PitchRoster.Add(New c_PitchersG)


270:        glGA(glData.RTSGame).Team(kkT).BatStats.Clear()
280:        kkB = New c_BatStats
285:        kkB.Field = New c_FieldStats
290:        glGA(glData.RTSGame).Team(kkT).BatStats.Add(kkB)
300:        glGA(glData.RTSGame).Team(kkT).PitchStats.Clear()
310:        glGA(glData.RTSGame).Team(kkT).PitchStats.Add(New c_PitchStats)

320:        glGA(glData.RTSGame).Team(kkT).BatRosterID.Clear()
330:        glGA(glData.RTSGame).Team(kkT).BatRosterID.Add(0)
340:        glGA(glData.RTSGame).Team(kkT).PitchRosterID.Clear()
350:        glGA(glData.RTSGame).Team(kkT).PitchRosterID.Add(0)
360:    Next kkT

    End Sub
    ''' <summary>
    ''' Returns whether the schedule holds at least two entries between the same two teams as entry
    ''' iG on the same day, month and year, with the teams in either order. Entry iG itself is
    ''' counted, so True means there is another meeting that day. Example: entries 40 and 41 share a
    ''' date with the teams swapped; for iG = 40 the count reaches 2 at entry 41 and the scan stops.
    ''' </summary>
    Function fDoubleHeader(iG As Integer)
        Dim cc As Integer = 0, G As Integer
        ' The scan starts at 1, like every list walk in this module, so index 0 is never compared.
        For G = 1 To glScheduleDB.Count - 1
            With glScheduleDB(G)
                If .Day = glScheduleDB(iG).Day Then
                    If .Month = glScheduleDB(iG).Month Then
                        If .Year = glScheduleDB(iG).Year Then
                            If .Team(0) = glScheduleDB(iG).Team(0) Then
                                If .Team(1) = glScheduleDB(iG).Team(1) Then
                                    cc = cc + 1
                                    ' Two matches are enough to decide the result, so the scan
                                    ' stops early.
                                    If cc = 2 Then Exit For
                                End If
                            End If
                            ' Same pairing with the sides reversed, so a meeting counts whichever
                            ' team is listed first in each entry.
                            If .Team(1) = glScheduleDB(iG).Team(0) Then
                                If .Team(0) = glScheduleDB(iG).Team(1) Then
                                    cc = cc + 1
                                    If cc = 2 Then Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            End With

        Next G

        ' For iG of 1 or more, entry iG matches itself, so cc is at least 1 and only a second
        ' match makes this True.
        Return cc > 1


    End Function
    ''' <summary>
    ''' Copies the scheduled game's identity into the archive record and decides innings and DH. The
    ''' game id is glMiscDB.NextGame and NoInns defaults to 9. DH follows team 1. In playoffs,
    ''' season option DH 1 takes team 1's DH, DH 2 forces it on, and a ManualDH on team 1 overrides
    ''' either. In the regular season, an exhibition or DH option 1 takes team 1's DH; otherwise its
    ''' conference's DH applies, unless team 1 has ManualDH and a different value. Both sides then
    ''' get the same DH value.
    ''' </summary>
    Sub SetGameStuff()

10:     glGA(glData.RTSGame).id = glMiscDB.NextGame
20:     glGA(glData.RTSGame).NoInns = 9
        ' For Boolean flags this holds only when Rules2020 is on and Rules2020DH9 is off; And, Not
        ' and the comparison with zero work bitwise.
        If (glSeasonOptions.Rules2020 And Not glSeasonOptions.Rules2020DH9) <> 0 Then
            ' Under those rules, doubleheader games (see fDoubleHeader) and exhibitions drop to
            ' seven innings.
            If fDoubleHeader(glMiscDB.NextGame) Or glSeasonOptions.Exhibition Then
                glGA(glData.RTSGame).NoInns = 7
            End If
        End If
        ' Each side takes its team id from the schedule entry's Team(KK). TeamGameNo is this
        ' game's slot in that team's own game list, from fGetTeamGameNo. NextGameToday comes from
        ' fIsNextGameToday.
        Dim KK As Integer
30:     For KK = 0 To 1
32:         glGame(glData.RTSGame).Team(KK).NextGameToday = fIsNextGameToday(KK)
40:         glGA(glData.RTSGame).Team(KK).id = glScheduleDB(glMiscDB.NextGame).Team(KK)
50:         glGame(glData.RTSGame).Team(KK).TeamGameNo = fGetTeamGameNo(glGA(glData.RTSGame).Team(KK).id, glGA(glData.RTSGame).id)
60:     Next KK


70:     If glMiscDB.Playoff Then
80:         If glSeasonOptions.DH = 1 Then
90:             glGA(glData.RTSGame).DH = glTeamsDB(glGA(glData.RTSGame).Team(1).id).DH
100:        ElseIf glSeasonOptions.DH = 2 Then
110:            glGA(glData.RTSGame).DH = 1
120:        End If
130:        If glTeamsDB(glGA(glData.RTSGame).Team(1).id).ManualDH = True Then
140:            glGA(glData.RTSGame).DH = glTeamsDB(glGA(glData.RTSGame).Team(1).id).DH
150:        End If


        Else    'regular season
160:        If glSeasonOptions.Exhibition = True Then
170:            glGA(glData.RTSGame).DH = glTeamsDB(glGA(glData.RTSGame).Team(1).id).DH
180:        Else
190:            If glSeasonOptions.DH = 1 Then
200:                glGA(glData.RTSGame).DH = glTeamsDB(glGA(glData.RTSGame).Team(1).id).DH
210:            Else
220:                glGA(glData.RTSGame).DH = glConfDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Conf).DH
230:                If glTeamsDB(glGA(glData.RTSGame).Team(1).id).DH <> glGA(glData.RTSGame).DH Then
240:                    If glTeamsDB(glGA(glData.RTSGame).Team(1).id).ManualDH = True Then
250:                        glGA(glData.RTSGame).DH = glTeamsDB(glGA(glData.RTSGame).Team(1).id).DH
260:                    End If
                    End If
270:            End If
280:        End If

        End If

300:    glGA(glData.RTSGame).Team(0).DH = glGA(glData.RTSGame).DH
310:    glGA(glData.RTSGame).Team(1).DH = glGA(glData.RTSGame).DH

    End Sub
    ''' <summary>
    ''' Loads both teams for the game already described by SetGameStuff, and the order of calls
    ''' matters. LoadPark reads team 1's stadium from LoadTeams, and LoadBatter reads the park's
    ''' RAFT_Col2, so LoadPark runs before LoadRosters. MissRosters may clear an injury before
    ''' LoadRosters decides who is loaded. Batters load before pitchers because a pitcher is added
    ''' only when his UIDS matches a loaded batter. SetStartersBeforeGame sets the StarterIPAllowed
    ''' values that SetGameClosers checks. BlockSteal 1 to 3 is reset to 0 for the new game.
    ''' </summary>
    Sub LoadUpGame()
        Dim kk As Integer, i As Integer, Good As Boolean
10:     SetGameStuff()
20:     LoadTeams(0)
30:     LoadTeams(1)
50:     LoadPark()
60:     MissRosters(0)
70:     MissRosters(1)
80:     LoadRosters(0)
90:     LoadRosters(1)
110:    SetPHSub()
120:    SetManualODR(0)
130:    SetManualODR(1)
140:    For kk = 1 To 3
150:        glData.BlockSteal(kk) = 0
160:    Next kk
170:    SetStartersBeforeGame()
190:    SetGameClosers()
200:    Return


    End Sub
    ''' <summary>
    ''' Copies side sT's team data from the glTeamsDB entry named by its id into the game's glTeam:
    ''' trimmed name, park, year, UID, conference, and the six rotation and six closer slots
    ''' (indices 0 to 5). Needs glGA Team(sT).id, which SetGameStuff sets.
    ''' </summary>
    Sub LoadTeams(sT As Integer)

        With glGame(glData.RTSGame)
            ' Trim drops leading and trailing spaces from the stored name.
            .glTeam(sT).Name = Trim(glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Name)
            ' Stadium is the default park that LoadPark uses.
            .glTeam(sT).Stadium = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Park
            .glTeam(sT).Year = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Year
            .glTeam(sT).UID = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).UID
            Dim kk As Integer
            For kk = 0 To 5
                ' Closer slots are copied here, but SetGameClosers reads them again straight from
                ' glTeamsDB.
                .glTeam(sT).Rotation(kk) = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Starters(kk)
                .glTeam(sT).Closer(kk) = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Closer(kk)
            Next kk
            .glTeam(sT).Conf = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Conf
        End With

    End Sub
    ''' <summary>
    ''' Makes sure each fielding position 2 to 9 has at least one player available for today's game.
    ''' A player counts when INJ for today's game number is below 1 and his Def at the position is
    ''' above 0. For a position with nobody, it picks the eligible player whose INJ is above 1 and
    ''' who has the fewest RealF_S(1, p) games, counting 0 as 1. That player's INJ for today is set
    ''' to 0, and the first later slot up to 200 whose INJ is 0 is set to 3. Example: injured
    ''' candidates with 12 and 0 games; the second counts as 1 and is chosen.
    ''' </summary>
    Sub MissRosters(sT As Integer)
        ' Indices 2 to 9 are fielding positions. RStarter counts available players per position
        ' and is filled once before any injury is cleared, so a player restored for one position
        ' is not counted for later positions. RMinGames and RMinPlayer hold the fewest games seen
        ' and the glBattersDB index of that player.
        Dim RStarter(0 To 9) As Integer  'roster
        Dim RMinGames(0 To 9) As Integer
        Dim RMinPlayer(0 To 9) As Integer
        Dim p As Integer, G As Integer, X As Integer, KK As Integer

        ' iG is the team's game count including today, from fGetGame; it is used as the game index
        ' into the INJ profile.
        Dim iG As Integer
10:     iG = fGetGame([glGA](glData.RTSGame).Team(sT).id)
        'First look for uninjured players
        Dim pp As Integer
20:     For p = 1 To 9
30:         RMinGames(p) = 9999   ' a high number
40:     Next p

50:     For G = 1 To glBattersDB.Count - 1

60:         If glBattersDB(G).Team = glGA(glData.RTSGame).Team(sT).id Then

70:             If glBattersDB(G).Profile.INJ(iG, 0) < 1 Then    'not injured
80:                 For p = 2 To 9
90:                     If glBattersDB(G).Fielding(p).Def > 0 Then  'can play this position and not injured
100:                        RStarter(p) = RStarter(p) + 1   'Player that is eligible for position
110:                    End If
120:                Next p
130:            End If

            End If


140:    Next G

150:    For p = 2 To 9
160:        If RStarter(p) = 0 Then 'no players currently can play this position
170:            'get the player with the least amount of games
180:            For G = 1 To glBattersDB.Count - 1
190:                If glBattersDB(G).Team = glGA(glData.RTSGame).Team(sT).id Then
200:                    If glBattersDB(G).Profile.INJ(iG, 0) > 1 Then
                            ' Because the first pass needs INJ below 1 and this one needs INJ
                            ' above 1, a player whose INJ is exactly 1 is in neither group. A
                            ' strict comparison below keeps the earliest player on ties.
                            If glBattersDB(G).Fielding(p).Def > 0 Then
210:                            pp = CInt(glBattersDB(G).Stats.RealF_S(1, p))
220:                            If pp = 0 Then pp = 1

230:                            If pp < RMinGames(p) Then
240:                                RMinGames(p) = pp
250:                                RMinPlayer(p) = G
260:                            End If
                            End If
                        End If
                    End If
270:            Next G
280:        End If

290:        If RMinPlayer(p) > 0 Then

300:            glBattersDB(RMinPlayer(p)).Profile.INJ(iG, 0) = 0  'change back to non injured
310:            For X = iG + 1 To 200
320:                If glBattersDB(RMinPlayer(p)).Profile.INJ(X, 0) = 0 Then
330:                    glBattersDB(RMinPlayer(p)).Profile.INJ(X, 0) = 3   'put this to minor
340:                    Exit For
350:                End If
360:            Next X
370:        End If
380:    Next p


    End Sub
    ''' <summary>
    ''' Adds the team's uninjured players to the game rosters and tracks three leaders in Top3(stat,
    ''' sT, 0 to 2): the glBattersDB index, the value, and 1 when that player is uninjured today.
    ''' The hits leader (Data 15) only considers batters with more than 3.1 AB (Data 25) per team
    ''' game; the other two (Data 9 and 11) have no such limit. Comparisons are strict, so the
    ''' earlier batter keeps a tie. Every team batter's positive MissedGames drops by one, whether
    ''' or not he is loaded.
    ''' </summary>
    Sub LoadRosters(sT As Integer)
        Dim tmpTeamGames As Integer, G As Integer, X As Single
        Dim B As Integer, xG As Integer, NowGamesPlayed As Integer, pB As Integer

        ' Team games so far are wins plus losses plus ties from the standings; with none played,
        ' the leader tracking is skipped.
        tmpTeamGames = glStandingsDB(glGA(glData.RTSGame).Team(sT).id).W + glStandingsDB(glGA(glData.RTSGame).Team(sT).id).L + glStandingsDB(glGA(glData.RTSGame).Team(sT).id).T

        ' Any total above 170 is replaced with 162 before the AB threshold is applied. Example: at
        ' 50 team games a batter needs more than 155 AB.
        If tmpTeamGames > 170 Then tmpTeamGames = 162   'this is for 2020
        ' Today's game number for INJ lookups comes from the schedule through fGetGame, not from
        ' the standings total above.
        NowGamesPlayed = fGetGame(glGA(glData.RTSGame).Team(sT).id)
60:     For B = 1 To glBattersDB.Count - 1
70:         If glBattersDB(B).Team = glGA(glData.RTSGame).Team(sT).id Then
80:             If tmpTeamGames > 0 Then
                    ' pB is reset for each batter, so an earlier batter's stats row is never
                    ' reused when this UID has no TeamBT entry for the team.
                    pB = 0
90:                 For G = 0 To 5
100:                    If glUIDDB(glBattersDB(B).UID).TeamBT(G) = glGA(glData.RTSGame).Team(sT).id Then
110:                        pB = glUIDDB(glBattersDB(B).UID).TeamBS(G)
120:                        Exit For
130:                    End If
140:                Next G
150:                If pB > 0 Then
160:                    X = glPTStatsB(pB).Data(25, 0, 0)    'AB
170:                    If X > tmpTeamGames * 3.1 Then
180:                        X = glPTStatsB(pB).Data(15, 0, 0)  'h
190:                        If X > glGame(glData.RTSGame).Top3(1, sT, 1) Then
200:                            glGame(glData.RTSGame).Top3(1, sT, 1) = X
210:                            glGame(glData.RTSGame).Top3(1, sT, 0) = B
220:                            glGame(glData.RTSGame).Top3(1, sT, 2) = 0
230:                            If glBattersDB(B).Profile.INJ(NowGamesPlayed, 0) < 1 Then glGame(glData.RTSGame).Top3(1, sT, 2) = 1
240:                        End If
                        End If
250:                    X = glPTStatsB(pB).Data(9, 0, 0)  'hr
260:                    If X > glGame(glData.RTSGame).Top3(2, sT, 1) Then
270:                        glGame(glData.RTSGame).Top3(2, sT, 1) = X
280:                        glGame(glData.RTSGame).Top3(2, sT, 0) = B
290:                        glGame(glData.RTSGame).Top3(2, sT, 2) = 0
300:                        If glBattersDB(B).Profile.INJ(NowGamesPlayed, 0) < 1 Then glGame(glData.RTSGame).Top3(2, sT, 2) = 1
310:                    End If
320:                    X = glPTStatsB(pB).Data(11, 0, 0)
330:                    If X > glGame(glData.RTSGame).Top3(3, sT, 1) Then
340:                        glGame(glData.RTSGame).Top3(3, sT, 1) = X
350:                        glGame(glData.RTSGame).Top3(3, sT, 0) = B
360:                        glGame(glData.RTSGame).Top3(3, sT, 2) = 0
370:                        If glBattersDB(B).Profile.INJ(NowGamesPlayed, 0) < 1 Then glGame(glData.RTSGame).Top3(3, sT, 2) = 1
380:                    End If
                    End If
                End If
390:            If glBattersDB(B).MissedGames > 0 Then glBattersDB(B).MissedGames = glBattersDB(B).MissedGames - 1
400:            If glBattersDB(B).Profile.INJ(NowGamesPlayed, 0) < 1 Then LoadBatter(sT, glBattersDB(B), B)   'not injured

            End If
410:    Next B

420:    For xG = 1 To glPitchersDB.Count - 1
430:        If glPitchersDB(xG).Team = glGA(glData.RTSGame).Team(sT).id Then
440:            If glPitchersDB(xG).Profile.INJ(NowGamesPlayed, 0) < 1 Then
450:                If fFindBatter(glPitchersDB(xG).UIDS, sT) Then
460:                    LoadPitcher(sT, glPitchersDB(xG), xG)
470:                End If
                End If
            End If
480:    Next xG


    End Sub
    ''' <summary>
    ''' Builds the game copy of one batter from glBattersDB entry sID and appends it to the side's
    ''' BatRoster. sID is appended to BatRosterID at the same index, so roster index n maps back
    ''' through BatRosterID(n), which FindCumStats relies on. MissedGames starts at 0 and InGame at
    ''' False.
    ''' </summary>
    Sub LoadBatter(sTeams As Integer, OldBatter As c_BattersDB, sID As Integer)
        Dim NewBatter As New c_BattersG
        With NewBatter
            .ID = OldBatter.id
            ' MainID keeps the glBattersDB index, while ID keeps the record's own id.
            .MainID = sID
            .UID = OldBatter.UID
            .UIDS = OldBatter.UIDS
            .Year = OldBatter.Year
            .Team = OldBatter.Team
            .cName = OldBatter.cName
            .sName = OldBatter.sName

            .Steal = OldBatter.Steal
            .Jump = OldBatter.Jump
            .Speed = OldBatter.Speed

            ' Each position 0 to 9 gets a new c_FieldPlayerDB filled field by field, so the game
            ' copy's fielding objects are separate from the database batter's.
            Dim KK As Integer
10:         For KK = 0 To 9
20:             .Fielding(KK) = New c_FieldPlayerDB
30:             .Fielding(KK).Arm = OldBatter.Fielding(KK).Arm
40:             .Fielding(KK).Def = OldBatter.Fielding(KK).Def
50:             .Fielding(KK).Fav = OldBatter.Fielding(KK).Fav
60:             .Fielding(KK).FError = OldBatter.Fielding(KK).FError
70:         Next KK
            Dim X As Integer, Y As Integer
            Dim tmpAA As Integer
80:         For X = 0 To 6
90:             For Y = 0 To 6
100:                .Matrix(X, Y) = OldBatter.Matrix(X, Y)
110:                .Matrix1(X, Y) = OldBatter.Matrix1(X, Y)

                    ' Only column 2 cells holding one of these two codes are adjusted. The
                    ' adjustment also needs the BPRAFT option on and a nonzero RAFT_Col2 for the
                    ' park that LoadPark loaded.
                    If (.Matrix(X, Y) = &H37 Or .Matrix(X, Y) = &H3C) And Y = 2 Then

                        'pc05, changed to add for random error value
                        If glSeasonOptions.BPRAFT And glGame(glData.RTSGame).Park.RAFT_Col2 <> 0 Then


                            ' Matrix1 cells are text: the cell's numeric value is shifted by the
                            ' park's RAFT_Col2 and written back as text.
                            .Matrix1(X, Y) = Format(Val(.Matrix1(X, Y)) + glGame(glData.RTSGame).Park.RAFT_Col2, "")

                            If .Matrix1(X, Y) = "-1" Then .Matrix1(X, Y) = "0"
                            ' RAFTBPAdj records the park adjustment applied to this card.
                            .RAFTBPAdj = glGame(glData.RTSGame).Park.RAFT_Col2

                        End If


                    End If

120:                .MatrixRL(X, Y) = OldBatter.MatrixRL(X, Y)
130:                .MatrixBP(X, Y) = OldBatter.MatrixBP(X, Y)
140:            Next Y
150:        Next X
160:        .Bats = OldBatter.Bats
170:        .Age = OldBatter.Age
180:        .Bunt = OldBatter.Bunt
190:        For X = 0 To 6
200:            .HR(X) = OldBatter.HR(X)
210:        Next X


220:        .Pitcher = OldBatter.Pitcher
230:        .PH = OldBatter.PH

240:        .MissedGames = 0
250:        .AIBunt = OldBatter.AIBunt
260:        .ActualG = OldBatter.ActualG
270:        .TeamGL = OldBatter.TeamGL
280:        .InGame = False
290:        .Games = OldBatter.Games
300:        .AsDH = OldBatter.AsDH
310:        .TradePct = OldBatter.TradePct
320:        .OrigTeam = OldBatter.OrigTeam
330:        .TeamTrade = OldBatter.TeamTrade
340:        .SeasonCode = OldBatter.SeasonCode
350:        .ADJ_AB = OldBatter.ADJ_AB
        End With


        'pc05, add generic pc
        If glSeasonOptions.GenericPC And OldBatter.Stats.Real_S(2) < 30 Then
            ' With GenericPC on and Real_S(2) below 30, a batter that fIsPitcher identifies gets
            ' rows and columns 1 to 6 of Matrix and Matrix1 from glGenericPC(glData.BatCard), with
            ' MatrixBP and MatrixRL zeroed there. Row and column 0 keep the player's own values.
            ' This runs after the park adjustment, so adjusted cells in that range are replaced.
            If fIsPitcher(sID, False, False) = True Then
                Dim X As Integer, Y As Integer
                For X = 1 To 6
                    For Y = 1 To 6
                        NewBatter.Matrix(X, Y) = glGenericPC(glData.BatCard).Matrix(X, Y)
                        NewBatter.Matrix1(X, Y) = glGenericPC(glData.BatCard).Matrix1(X, Y)
                        NewBatter.MatrixBP(X, Y) = 0
                        NewBatter.MatrixRL(X, Y) = 0
                    Next Y
                Next X
            End If

        End If
        'end pc05 add generic




        glGame(glData.RTSGame).glTeam(sTeams).BatRoster.Add(NewBatter)
        ' Keeps BatRosterID index-aligned with BatRoster.
        glGA(glData.RTSGame).Team(sTeams).BatRosterID.Add(sID)


    End Sub
    ''' <summary>
    ''' Builds the game copy of one pitcher from glPitchersDB entry sID and appends it to
    ''' PitchRoster, with sID appended to PitchRosterID at the same index. LoadRosters calls it only
    ''' for uninjured pitchers whose UIDS already has a loaded batter entry.
    ''' </summary>
    Sub LoadPitcher(sTeams As Integer, OldPitcher As c_PitchersDB, sID As Integer)


        Dim NewPitcher As New c_PitchersG
        With NewPitcher
            ' A new Fielding object keeps the game copy's fielding separate from the database
            ' pitcher's.
            .Fielding = New c_FieldPlayerDB
            .InGame = False

            .Fielding.Arm = OldPitcher.Fielding.Arm
            .Fielding.Def = OldPitcher.Fielding.Def
            .Fielding.Fav = OldPitcher.Fielding.Fav
            .Fielding.FError = OldPitcher.Fielding.FError
            Dim X As Integer, Y As Integer
10:         For X = 0 To 6
20:             For Y = 0 To 6
30:                 .Matrix(X, Y) = OldPitcher.Matrix(X, Y)
40:                 .Matrix1(X, Y) = OldPitcher.Matrix1(X, Y)
50:             Next Y
60:         Next X
70:         .id = OldPitcher.id
80:         .MainID = sID
90:         .Year = OldPitcher.Year
100:        .Team = OldPitcher.Team
110:        .cName = OldPitcher.cName
120:        .sName = OldPitcher.sName
130:        .Steal = OldPitcher.Steal
140:        .Jump = OldPitcher.Jump
150:        .Speed = OldPitcher.Speed
160:        .BCard = OldPitcher.BCard
170:        .UID = OldPitcher.UID
180:        .UIDS = OldPitcher.UIDS
190:        .Start = OldPitcher.Start
200:        .StartBonus = OldPitcher.StartBonus
210:        .Relief = OldPitcher.Relief
220:        .ReliefBonus = OldPitcher.ReliefBonus
230:        .Hold = OldPitcher.Hold   '2017j
240:        .wp = OldPitcher.wp
250:        .Age = OldPitcher.Age
260:        .BatHand = OldPitcher.BatHand
270:        .Bunt = OldPitcher.Bunt
320:        .BF = OldPitcher.BF
330:        .RRLL = OldPitcher.RRLL
340:        .GBFB = OldPitcher.GBFB
350:        .Games = OldPitcher.Games
360:        .TempS1 = OldPitcher.TempS1
370:        .TradePct = OldPitcher.TradePct
380:        .Throws = OldPitcher.Throws
390:        .Switch = OldPitcher.Switch
400:        .EH = OldPitcher.EH
410:        .BFBoost = OldPitcher.BFBoost
420:        Dim P As Integer, G As Integer
430:        For G = 0 To 6
440:            For P = 0 To 2
450:                .HR(G, P) = OldPitcher.HR(G, P)
460:            Next P
470:        Next G

480:    End With

        ' With Pitcher option 1, a pitcher whose RRLL or GBFB is positive has row 4 of Matrix and
        ' Matrix1 rebuilt from column 0. For each column c of 1, 2, 3, 5 and 6, cell (4, c) takes
        ' the value of cell (c, 0); for example, Matrix(2, 0) is copied into Matrix(4, 2). Cells
        ' (4, 0) and (4, 4) keep their own values.
        If glSeasonOptions.Pitcher = 1 Then            ' default r,r,l,l
            If NewPitcher.RRLL > 0 Or NewPitcher.GBFB > 0 Then
                NewPitcher.Matrix(4, 1) = NewPitcher.Matrix(1, 0)
                NewPitcher.Matrix(4, 2) = NewPitcher.Matrix(2, 0)
                NewPitcher.Matrix(4, 3) = NewPitcher.Matrix(3, 0)
                NewPitcher.Matrix(4, 5) = NewPitcher.Matrix(5, 0)
                NewPitcher.Matrix(4, 6) = NewPitcher.Matrix(6, 0)
                NewPitcher.Matrix1(4, 1) = NewPitcher.Matrix1(1, 0)
                NewPitcher.Matrix1(4, 2) = NewPitcher.Matrix1(2, 0)
                NewPitcher.Matrix1(4, 3) = NewPitcher.Matrix1(3, 0)
                NewPitcher.Matrix1(4, 5) = NewPitcher.Matrix1(5, 0)
                NewPitcher.Matrix1(4, 6) = NewPitcher.Matrix1(6, 0)
            End If
        End If


490:    glGame(glData.RTSGame).glTeam(sTeams).PitchRoster.Add(NewPitcher)
500:    glGA(glData.RTSGame).Team(sTeams).PitchRosterID.Add(sID)


    End Sub
    ''' <summary>
    ''' The park is team 1's stadium unless the schedule entry names a park with GamePark above 0.
    ''' The chosen glParkDB entry is assigned to the game's Park, whose RAFT_Col2 LoadBatter reads,
    ''' so this runs before LoadRosters.
    ''' </summary>
    Sub LoadPark()
        glGA(glData.RTSGame).Park_ID = glGame(glData.RTSGame).glTeam(1).Stadium
        If [glScheduleDB](glGA(glData.RTSGame).id).GamePark > 0 Then
            glGA(glData.RTSGame).Park_ID = [glScheduleDB](glGA(glData.RTSGame).id).GamePark
        End If

        glGame(glData.RTSGame).Park = glParkDB(glGA(glData.RTSGame).Park_ID)

    End Sub
    ''' <summary>
    ''' Adds each side's roster totals into PosSub, which this routine never resets. PosSub(0)
    ''' counts team batters, PosSub(1) sums their Games, and PosSub(2 to 9) sums RealF_T(1, P) minus
    ''' RealF_T(11, P) per position. Example: one batter with 40 and 30 at position 4 and another
    ''' with 10 and 10 add 10 to PosSub(4).
    ''' </summary>
    Sub SetPHSub()
        Dim T As Integer, G As Integer, P As Integer

10:     For T = 0 To 1
20:         For G = 1 To glBattersDB.Count - 1
30:             If glBattersDB(G).Team = glGA(glData.RTSGame).Team(T).id Then

40:                 glGame(glData.RTSGame).Team(T).PosSub(0) += 1
50:                 glGame(glData.RTSGame).Team(T).PosSub(1) += glBattersDB(G).Games   'total games played 
60:                 For P = 2 To 9
70:                     glGame(glData.RTSGame).Team(T).PosSub(P) += (glBattersDB(G).Stats.RealF_T(1, P) - glBattersDB(G).Stats.RealF_T(11, P))  'total poschanges
80:                 Next P
                End If

90:         Next G
100:    Next T


    End Sub
    ''' <summary>
    ''' Sets StarterIPAllowed for roster pitchers who are due to start within the next five days.
    ''' For each side it finds this game in the team's game list (slot pc, day number cs), then
    ''' checks that slot and the next five. For each listed game within five days, it records in
    ''' NextStarters the first team pitcher whose Profile.Starter for that slot is 1, with how many
    ''' days away that game is. Roster pitchers whose id matches a NextStarters entry then get
    ''' StarterIPAllowed from the days-away count and their Relief value. A value of -1 keeps
    ''' SetGameClosers' profile and general searches from picking them.
    ''' </summary>
    Sub SetStartersBeforeGame()
        ' If the game is not in the team's list, pc and cs keep the previous side's values (0 on
        ' the first side).
        Dim ccc As Integer, cc As Integer, pc As Integer, bc As Integer, f As Integer, cs As Integer

        ' TWC numbers the found starters from 1; with six slots checked it reaches at most 6,
        ' within the ten entries read below. NextStarters entries are overwritten on each call but
        ' never cleared.
        Dim TWC As Integer, P As Integer, pID As Integer

        'for now, we just want to set the first starters before this game
10:     For bc = 0 To 1
20:         For ccc = 1 To 200
30:             If glTeamGamesDB(glGA(glData.RTSGame).Team(bc).id).Games(ccc) = glGA(glData.RTSGame).id Then
40:                 cs = fGetDayNumber(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month)
50:                 pc = ccc
60:                 Exit For
70:             End If
80:         Next ccc

90:         TWC = 0
100:        For P = pc To pc + 5   'look from the next G game for 5 days
110:            If glTeamGamesDB(glGA(glData.RTSGame).Team(bc).id).Games(P) > 0 Then
120:                f = fGetDayNumber(glScheduleDB(glTeamGamesDB(glGA(glData.RTSGame).Team(bc).id).Games(P)).Day, glScheduleDB(glTeamGamesDB(glGA(glData.RTSGame).Team(bc).id).Games(P)).Month)
130:                If f - cs <= 5 Then

140:                    For cc = 1 To glPitchersDB.Count - 1    'we have a guy whose pitching soon and set him up
150:                        If glPitchersDB(cc).Team = glGA(glData.RTSGame).Team(bc).id Then
160:                            If glPitchersDB(cc).Profile.Starter(P) = 1 Then
170:                                TWC = TWC + 1
180:                                glGame(glData.RTSGame).Team(bc).NextStarters(TWC, 0) = cc
190:                                glGame(glData.RTSGame).Team(bc).NextStarters(TWC, 1) = f - cs   'how many games away
200:                                Exit For
210:                            End If
220:                        End If

230:                    Next cc

240:                End If


250:            End If


260:        Next P

270:        For P = 1 To glGame(glData.RTSGame).glTeam(bc).PitchRoster.Count - 1
280:            With glGame(glData.RTSGame).glTeam(bc).PitchRoster(P)
290:                pID = .id
300:                For f = 1 To 10
310:                    If glGame(glData.RTSGame).Team(bc).NextStarters(f, 0) = pID Then
320:                        Select Case glGame(glData.RTSGame).Team(bc).NextStarters(f, 1)
                                ' A start within two days marks the pitcher unavailable (-1).
                                Case 0, 1, 2
330:                                .StarterIPAllowed = -1

350:                            Case 3
360:                                Select Case .Relief
                                        ' Three days away: Relief 2 or 3 allows 3, above 3 allows
                                        ' 6, and anything else gives -1.
                                        Case 2, 3
370:                                        .StarterIPAllowed = 3
380:                                    Case Is > 3
390:                                        .StarterIPAllowed = 6
400:                                    Case Else
410:                                        .StarterIPAllowed = -1

                                    End Select

430:                            Case 4
440:                                Select Case .Relief
                                        ' Four days away: Relief 2 to 6 allows 6, and above 6
                                        ' allows 9; for example, Relief 7 gives 9.
                                        Case 2, 3, 4, 5, 6
                                            .StarterIPAllowed = 6
450:                                    Case Is > 6
460:                                        .StarterIPAllowed = 9
                                        ' Relief below 2 leaves him unavailable.
                                        Case Else
470:                                        .StarterIPAllowed = -1
                                    End Select

500:                            Case 5
510:                                Select Case .Relief
                                        ' Five days away: Relief 2 or 3 allows 9, and above 3
                                        ' allows 12. Days-away values outside 0 to 5 leave
                                        ' StarterIPAllowed unchanged.
                                        Case 2, 3
520:                                        .StarterIPAllowed = 9
530:                                    Case Is > 3
540:                                        .StarterIPAllowed = 12
                                        Case Else
550:                                        .StarterIPAllowed = -1
                                    End Select

560:                        End Select
                        End If
570:                Next f
                End With

            Next P


580:    Next bc

    End Sub
    ''' <summary>
    ''' Real-lineup pitchers are used only with the RealLU option and a Game_No of 0 or more on the
    ''' schedule entry; otherwise AI_Pitcher_Selection chooses for both sides.
    ''' </summary>
    Sub SetStartingPitchers()

        If glSeasonOptions.RealLU And glScheduleDB(glGA(glData.RTSGame).id).Game_No >= 0 Then
            GetRLUPitcher(0)
            GetRLUPitcher(1)
        Else
            AI_Pitcher_Selection.SetAIPitchers()
        End If
    End Sub
    ''' <summary>
    ''' Chooses both batting orders. It uses real lineups under the same RealLU and Game_No test as
    ''' SetStartingPitchers, otherwise each side's default lineup. SetAILineups is the fallback
    ''' whenever a lineup is not found or fails to load.
    ''' </summary>
    Sub SetStartingLineups()
        Dim i As Integer, h As Integer

        If glSeasonOptions.RealLU And [glScheduleDB](glGA(glData.RTSGame).id).Game_No >= 0 Then
            If AI_Lineups.fRealLineUps(0) = False Then
                ' Only a trace for a missing real lineup: the team name followed by day and month.
                Debug.Print(glTeamsDB([glScheduleDB](glGA(glData.RTSGame).id).Team(0)).Name & "-" & [glScheduleDB](glGA(glData.RTSGame).id).Day & [glScheduleDB](glGA(glData.RTSGame).id).Month)
                ' The second argument is 9 without DH and 0 with it: DH 0 gives 9 + 0 = 9, and DH
                ' 1 gives 9 - 9 = 0.
                AI_Lineups.SetAILineups(0, 9 + [glGA](glData.RTSGame).Team(0).DH * -9, True)
            End If

            If AI_Lineups.fRealLineUps(1) = False Then
                Debug.Print(glTeamsDB([glScheduleDB](glGA(glData.RTSGame).id).Team(1)).Name & "-" & [glScheduleDB](glGA(glData.RTSGame).id).Day & [glScheduleDB](glGA(glData.RTSGame).id).Month)
                AI_Lineups.SetAILineups(1, 9 + [glGA](glData.RTSGame).Team(1).DH * -9, True)
            End If
        Else
            Dim dd As c_LineupsDB
            dd = AI_Lineups.fFindDefaultLU(0, False, -1)
            ' A returned entry with Team 0 means no default lineup was found.
            If dd.Team = 0 Then
                AI_Lineups.SetAILineups(0, 9 + [glGA](glData.RTSGame).Team(0).DH * -9, True)
            Else
                ' A default that fLoadDefault cannot apply also falls back to the AI lineup.
                If AI_Lineups.fLoadDefault(0, dd) = False Then
                    AI_Lineups.SetAILineups(0, 9 + [glGA](glData.RTSGame).Team(0).DH * -9, True)
                End If
            End If
            dd = AI_Lineups.fFindDefaultLU(1, False, -1)
            If dd.Team = 0 Then
                AI_Lineups.SetAILineups(1, 9 + [glGA](glData.RTSGame).Team(1).DH * -9, True)
            Else
                If AI_Lineups.fLoadDefault(1, dd) = False Then
                    AI_Lineups.SetAILineups(1, 9 + [glGA](glData.RTSGame).Team(1).DH * -9, True)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' For each position 1 to 9 on both sides, Field(P) is the batting row of the fielder there.
    ''' That row's BatStats id, a roster index, is passed to CheckFPos with the position and side; a
    ''' row of 0 is skipped.
    ''' </summary>
    Sub CheckDefaultFielding()
        Dim P As Integer, S As Integer, i As Integer
        For P = 1 To 9
            S = glGame(glData.RTSGame).Team(0).Field(P)
            If S > 0 Then
                S = glGA(glData.RTSGame).Team(0).BatStats(S).id
                CheckFPos(S, P, 0)
            End If
            S = glGame(glData.RTSGame).Team(1).Field(P)
            If S > 0 Then
                S = glGA(glData.RTSGame).Team(1).BatStats(S).id
                CheckFPos(S, P, 1)
            End If
        Next P

    End Sub

    ''' <summary>
    ''' Returns True when any batter roster entry from index 1 has the same UIDS as sUID after
    ''' trimming and lowercasing; an empty roster gives False. LoadRosters uses it so a pitcher is
    ''' loaded only alongside his batter entry.
    ''' </summary>
    Function fFindBatter(sUID As String, sT As Integer) As Boolean
        fFindBatter = False
        Dim bb As Integer
10:     For bb = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
20:         If LCase(Trim(sUID)) = LCase(Trim(glGame(glData.RTSGame).glTeam(sT).BatRoster(bb).UIDS)) Then
30:             fFindBatter = True
40:             Exit For
50:         End If
60:     Next bb


    End Function
    ''' <summary>
    ''' Counts schedule entries 1 to this game's id in which team sT appears on either side, so the
    ''' current game is included. Example: a team in entries 3, 7 and the current entry 12 gets 3.
    ''' MissRosters and LoadRosters use the count as today's index into INJ.
    ''' </summary>
    Function fGetGame(sT As Integer) As Integer
        'gets total number of games the team has played
        'need this because we are using the same player for both double headers
        Dim cc As Integer = 0, G As Integer
10:     For G = 1 To glGA(glData.RTSGame).id
20:         If [glScheduleDB](G).Team(0) = sT Then
30:             cc += 1
            End If
40:         If [glScheduleDB](G).Team(1) = sT Then
50:             cc += 1
            End If

60:     Next G
70:     Return cc
    End Function
    ''' <summary>
    ''' Turns the chosen Starters into game state for both sides, once rosters are loaded and
    ''' lineups and pitchers are set. Batting rows 1 to 9 (and 10 with DH) get roster indexes,
    ''' InGame and cumulative stats; empty lineup slots get fGetBestFielder for that slot's
    ''' position. With DH, Field(1) points at row 10, which holds the starting pitcher's batter
    ''' entry. It then counts the bullpen and calls the fatigue, fielder-start, starter and closer
    ''' steps in that order.
    ''' </summary>
    Sub SetUpGameRLU()
        ' sets up starting lineup, switches, etc.
        Dim tt As Integer, S As Integer, cc As Integer
        Dim gP As New c_PitchersDB
        Dim si As Integer, sUID As String, vUID As String, oB As Integer, ss As Integer, v As Integer
        Dim sP1 As c_PitchStats
10:     glGame(glData.RTSGame).Bat = 0

        Dim dError As Boolean, xk As Integer
20:     For tt = 0 To 1
            ' BatStats must hold only its index-0 entry here, so the 9 (or, with DH 1, 10) rows
            ' added line up with batting slots.
            Dim bS As c_BatStats, pS As c_PitchStats
30:         For cc = 1 To 9 + [glGA](glData.RTSGame).Team(tt).DH
31:             bS = New c_BatStats
35:             bS.Field = New c_FieldStats
36:             glGA(glData.RTSGame).Team(tt).BatStats.Add(bS)

37:         Next cc
38:         For cc = 1 To 9
40:             S = glGame(glData.RTSGame).Starters.Lineup(cc, tt)
50:             If S > 0 Then
60:                 glGA(glData.RTSGame).Team(tt).BatStats(cc).id = S
70:                 glGame(glData.RTSGame).glTeam(tt).BatRoster(glGA(glData.RTSGame).Team(tt).BatStats(cc).id).InGame = True

75:                 FindCumStats(tt, glGA(glData.RTSGame).Team(tt).BatStats(cc).id, cc)

80:             End If
90:         Next cc
            'fill in the blank with default fielding
100:        For cc = 1 To 9
110:            If glGA(glData.RTSGame).Team(tt).BatStats(cc).id = 0 Then
120:                S = fGetBestFielder(glGame(glData.RTSGame).Starters.Field(cc, tt), tt, False)
130:                glGA(glData.RTSGame).Team(tt).BatStats(cc).id = S
140:                glGame(glData.RTSGame).glTeam(tt).BatRoster(glGA(glData.RTSGame).Team(tt).BatStats(cc).id).InGame = True
                    ' A slot with no chosen starter gets the best fielder for that slot's
                    ' position, who is also marked InGame and given cumulative stats.
                    FindCumStats(tt, S, cc)

150:            End If
160:        Next cc

            'if DH then check for pitcherDH
            Dim gg As Integer
170:        If glGA(glData.RTSGame).Team(tt).DH = 1 Then
180:            sUID = glGame(glData.RTSGame).glTeam(tt).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(tt)).UIDS
190:            For cc = 1 To glGame(glData.RTSGame).glTeam(tt).BatRoster.Count - 1
200:                vUID = glGame(glData.RTSGame).glTeam(tt).BatRoster(cc).UIDS
210:                If vUID = sUID Then
220:                    glGA(glData.RTSGame).Team(tt).BatStats(10).id = cc
230:                    glGame(glData.RTSGame).glTeam(tt).BatRoster(cc).InGame = True
                        ' Row 10 is the batter entry whose UIDS equals the starting pitcher's
                        ' exactly, with no trimming or case change, unlike fFindBatter.
                        FindCumStats(tt, cc, 10)
240:                    Exit For
250:                End If
260:            Next cc

            End If


270:        sP1 = New c_PitchStats
280:        glGA(glData.RTSGame).Team(tt).PitchStats.Add(sP1)
290:        glGA(glData.RTSGame).Team(tt).PitchStats(1).id = glGame(glData.RTSGame).Starters.Pitcher(tt)

            ' Pitching row 1 is the starter, matching the PitcherUp of 1 that
            ' SetPitcherStartFatigue reads. Afterwards, each slot whose Starters.Field value is 10
            ' becomes DHSlot and adds one to that batter's AsDH in glBattersDB. BoxOrder lists the
            ' rows as two-digit numbers.
            FindCumStatsP(tt, glGA(glData.RTSGame).Team(tt).PitchStats(1).id, 1)


300:        glGame(glData.RTSGame).glTeam(tt).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(tt)).InGame = True
410:        If [glGA](glData.RTSGame).Team(tt).DH = 0 Then glGame(glData.RTSGame).Team(tt).PitcherSlot = glGame(glData.RTSGame).Starters.PitcherSlot(tt)

420:        For cc = 1 To 9

430:            glGame(glData.RTSGame).Team(tt).Lineup(cc) = cc
440:            si = glGame(glData.RTSGame).Starters.Field(cc, tt)
450:            If si = 10 Then
460:                glGame(glData.RTSGame).Team(tt).DHSlot = cc
470:                ss = glGame(glData.RTSGame).glTeam(tt).BatRoster(glGA(glData.RTSGame).Team(tt).BatStats(cc).id).ID
480:                glBattersDB(ss).AsDH += 1
                End If
490:            If si < 10 Then glGame(glData.RTSGame).Team(tt).Field(si) = cc
500:            glGA(glData.RTSGame).Team(tt).BatStats(cc).Field.POS = si
502:            glGA(glData.RTSGame).Team(tt).BatStats(cc).Field.OrigPos = si
504:            glGA(glData.RTSGame).Team(tt).BatStats(cc).Field.PosString(0) = si

510:        Next cc
520:        If [glGA](glData.RTSGame).Team(tt).DH = 1 Then
522:            glGame(glData.RTSGame).Team(tt).Field(1) = 10
524:            glGA(glData.RTSGame).Team(tt).BatStats(10).Field.POS = 1
526:            glGA(glData.RTSGame).Team(tt).BatStats(10).Field.OrigPos = 1
527:            glGA(glData.RTSGame).Team(tt).BatStats(10).Field.PosString(0) = 1
530:        End If
540:        glGA(glData.RTSGame).Team(tt).BoxOrder = "010203040506070809"
550:        If [glGA](glData.RTSGame).Team(tt).DH = 1 Then
560:            glGA(glData.RTSGame).Team(tt).BoxOrder = "01020304050607080910"
570:        End If

580:        BlockOffPitcherBat(tt)

            ' Each roster pitcher whose InGame is still False adds one to BullPenPitchers, which
            ' is added to here and not reset.
            For cc = 1 To glGame(glData.RTSGame).glTeam(tt).PitchRoster.Count - 1
                oB = glGame(glData.RTSGame).glTeam(tt).PitchRoster(cc).id
                dError = False

                If dError = False Then
                    If [glGame](glData.RTSGame).glTeam(tt).PitchRoster(cc).InGame = False Then
                        glGame(glData.RTSGame).Team(tt).BullPenPitchers += 1
590:                End If
600:            End If


610:        Next cc

620:    Next tt

700:    SetPitcherStartFatigue()
710:    AddFielderStarts()
720:    SetStartersBeforeGame()
730:    SetGameClosers()
    End Sub
    ''' <summary>
    ''' Applies fatigue to each side's starting pitcher, found through PitcherUp and its PitchStats
    ''' row, using this game's slot in the team's game list. A FAT_Relief of 1 marks him Tired. A
    ''' FAT_Starter of 2 lowers his game copy's BF by 8 with the BF option, or Start by 2 without
    ''' it. AlwaysA turns both steps off. With RealLU on, Tired is cleared and the loop ends after
    ''' side 0, so side 1 gets neither step.
    ''' </summary>
    Sub SetPitcherStartFatigue()
        Dim t As Integer, p As Integer, XX As Integer, iP As Integer, pG As Integer

        XX = fGetDayNumber(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month)
        For t = 0 To 1
            p = glGame(glData.RTSGame).Team(t).PitcherUp
            ' iP is a roster index; PitchRoster(iP).id is then used as the index into glPitchersDB
            ' for the fatigue profile.
            iP = glGA(glData.RTSGame).Team(t).PitchStats(p).id
            pG = fGetTeamGameNo(glGA(glData.RTSGame).Team(t).id, glGA(glData.RTSGame).id)

            'rlu if there is a real lineup and a pitcher is not tired, start him off with enough IP
            If glPitchersDB(glGame(glData.RTSGame).glTeam(t).PitchRoster(iP).id).Profile.FAT_Relief(pG) = 1 And Not glSeasonOptions.AlwaysA Then glGA(glData.RTSGame).Team(t).PitchStats(p).Tired = True

            If glPitchersDB(glGame(glData.RTSGame).glTeam(t).PitchRoster(iP).id).Profile.FAT_Starter(pG) = 2 And Not glSeasonOptions.AlwaysA Then

                ' Only the game copy in PitchRoster changes; the glPitchersDB record keeps its
                ' values.
                If glSeasonOptions.BF Then glGame(glData.RTSGame).glTeam(t).PitchRoster(iP).BF -= 8 Else glGame(glData.RTSGame).glTeam(t).PitchRoster(iP).Start -= 2
            End If

            If glSeasonOptions.RealLU Then
                glGA(glData.RTSGame).Team(t).PitchStats(p).Tired = False
                Exit For
            End If


        Next t
    End Sub
    ''' <summary>
    ''' Picks each side's closer and stores it in TeamCloser as a PitchRoster index; a side with no
    ''' candidate keeps whatever TeamCloser already held. With the team profile on, it takes the
    ''' first of the six closer slots whose pitcher can relieve, is not in the game and has
    ''' StarterIPAllowed of 0 or more, with no fallback. Without the profile, RealLU first tries
    ''' real-life closers whose CloserUsage fits this game, then any Closer-flagged pitcher passing
    ''' the checks. When there are several candidates, one is drawn at random by weight.
    ''' </summary>
    Sub SetGameClosers()
        Dim i As Integer, ii As Integer, p As Integer, CL(0 To 100) As Integer, cc As Integer, ff As Integer, xc As Integer, pT As Integer, pC As Integer

        For i = 0 To 1
            cc = 0
            ' pC is this game's slot in the team's game list, passed to fIsCloserForThisGame.
            pC = fGetTeamGameNo(glGA(glData.RTSGame).Team(i).id, glGA(glData.RTSGame).id)
            If glTeamsDB(glGA(glData.RTSGame).Team(i).id).Profile.UseProfile Then
                For ii = 0 To 5
                    If glTeamsDB(glGA(glData.RTSGame).Team(i).id).Closer(ii) > 0 Then
                        For p = 1 To glGame(glData.RTSGame).glTeam(i).PitchRoster.Count - 1
                            ' Profile closer ids are glPitchersDB indexes, so they are matched
                            ' against PitchRosterID rather than the roster index.
                            If glGA(glData.RTSGame).Team(i).PitchRosterID(p) = glTeamsDB(glGA(glData.RTSGame).Team(i).id).Closer(ii) Then
                                If fCanRelieve(glGame(glData.RTSGame).glTeam(i).PitchRoster(p).id, i) Then
                                    If glGame(glData.RTSGame).glTeam(i).PitchRoster(p).InGame = False Then
                                        If glGame(glData.RTSGame).glTeam(i).PitchRoster(p).StarterIPAllowed >= 0 Then
                                            cc += 1
                                            CL(cc) = p
                                            ' Under a profile, the first qualifying roster pitcher
                                            ' ends the search for this slot.
                                            If glTeamsDB(glGA(glData.RTSGame).Team(i).id).Profile.UseProfile Then Exit For
                                        End If
                                    End If
                                End If
                            End If
                        Next p
                    End If
                    ' cc can only be 1 here, so the first qualifying closer slot wins.
                    If cc = 1 Then
                        If glTeamsDB(glGA(glData.RTSGame).Team(i).id).Profile.UseProfile Then
                            glGame(glData.RTSGame).TeamCloser(i) = CL(1)
                            Exit For
                        End If
                    End If

                Next ii
            End If


            ' The non-profile searches start with cc at 0, since a profile team never reaches this
            ' block.
            If glTeamsDB(glGA(glData.RTSGame).Team(i).id).Profile.UseProfile = False Then
                If cc = 0 And glSeasonOptions.RealLU Then
                    ' checks for real life closer

                    For p = 1 To glGame(glData.RTSGame).glTeam(i).PitchRoster.Count - 1
                        ' Real-life closers found here are not checked against StarterIPAllowed.
                        If glPitchersDB(glGame(glData.RTSGame).glTeam(i).PitchRoster(p).MainID).Closer = True Then
                            If fCanRelieve(glGame(glData.RTSGame).glTeam(i).PitchRoster(p).id, i) Then
                                If glGame(glData.RTSGame).glTeam(i).PitchRoster(p).InGame = False Then
                                    If fIsCloserForThisGame(glPitchersDB(glGame(glData.RTSGame).glTeam(i).PitchRoster(p).MainID).CloserUsage, pC) Then
                                        cc += 1
                                        CL(cc) = p
                                    End If
                                End If
                            End If
                        End If


                    Next p

                End If

                If cc = 0 Then
                    For p = 1 To glGame(glData.RTSGame).glTeam(i).PitchRoster.Count - 1
                        With glGame(glData.RTSGame).glTeam(i).PitchRoster(p)
                            If glPitchersDB(.MainID).Closer = True Then
                                If fCanRelieve(.id, i) Then
                                    If .InGame = False Then
                                        ' Under RealLU, this fallback only takes closers with a
                                        ' blank CloserUsage.
                                        If glSeasonOptions.RealLU = False Or glPitchersDB(.MainID).CloserUsage = "" Then

                                            If .StarterIPAllowed >= 0 Then
                                                cc += 1
                                                CL(cc) = p
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        End With
                    Next p
                End If

                If cc = 1 Then
                    glGame(glData.RTSGame).TeamCloser(i) = CL(1)
                ElseIf cc > 0 Then
                    'chooses at random
                    Dim CLCumW(0 To cc) As Integer, tt As Integer, rC As Integer, ccCW As Single, Mult As Single, SP As Single, BB As Single, IP As Single, HR As Single

                    ' Each candidate's weight is ScaleIP + 6 x BB - 15 x HR, with counts scaled by
                    ' Mult, at least 1, and stored as an Integer. Example: ScaleIP 60 and
                    ' Real_T(8) 30 give Mult 2; Real_T(7) 10 and Real_T(1) 2 give BB 20 and HR 4,
                    ' so the weight is 60 + 120 - 60 = 120.
                    tt = 0
                    For xc = 1 To cc
                        With glPitchersDB(glGame(glData.RTSGame).glTeam(i).PitchRoster(CL(xc)).MainID)
                            Mult = 1
                            ' Without Real_T(8) above 0, the counts are used unscaled.
                            If .Stats.Real_T(8) > 0 Then Mult = .Profile.ScaleIP / .Stats.Real_T(8)
                            SP = .Profile.ScaleIP
                            BB = .Stats.Real_T(7) * Mult
                            HR = .Stats.Real_T(1) * Mult
                            ccCW = SP + BB * 6
                            ccCW -= HR * 15
                            ' The floor of 1 keeps every candidate drawable.
                            If ccCW < 1 Then ccCW = 1
                            CLCumW(xc) = ccCW
                            tt += CLCumW(xc)
                        End With

                    Next xc

                    ' The draw walks the running total and picks the first candidate whose total
                    ' reaches rC. Example: weights 120 and 30 make tt 150; rC up to 120 picks the
                    ' first, and above that the second.
                    rC = fRand(tt)
                    tt = 0
                    For xc = 1 To cc
                        tt = tt + CLCumW(xc)
                        If rC <= tt Then
                            glGame(glData.RTSGame).TeamCloser(i) = CL(xc)
                            Exit For
                        End If
                    Next xc
                End If


            End If

        Next i
    End Sub
    ''' <summary>
    ''' Credits a start to the fielder at each position 1 to 9 on both sides. The row named by
    ''' Field(L) gets Start(L) and Start(0) raised by one, and row 0 gets the same two increments. A
    ''' position already credited on that row is skipped, so a second run for the same game adds
    ''' nothing. With DH, Field(1) is row 10, so the pitcher's batting row receives the start at
    ''' position 1.
    ''' </summary>
    Sub AddFielderStarts()
        Dim L As Integer, t As Integer, R As Integer

10:     For t = 0 To 1
20:         For L = 1 To 9
30:             R = glGame(glData.RTSGame).Team(t).Field(L)
40:             If glGA(glData.RTSGame).Team(t).BatStats(R).Field.Start(L) = 0 Then

                    ' Given the zero check above, this sets Start(L) to 1.
                    glGA(glData.RTSGame).Team(t).BatStats(R).Field.Start(L) = glGA(glData.RTSGame).Team(t).BatStats(R).Field.Start(L) + 1

                    glGA(glData.RTSGame).Team(t).BatStats(R).Field.Start(0) = glGA(glData.RTSGame).Team(t).BatStats(R).Field.Start(0) + 1
                    glGA(glData.RTSGame).Team(t).BatStats(0).Field.Start(L) = glGA(glData.RTSGame).Team(t).BatStats(0).Field.Start(L) + 1
90:                 glGA(glData.RTSGame).Team(t).BatStats(0).Field.Start(0) = glGA(glData.RTSGame).Team(t).BatStats(0).Field.Start(0) + 1

                Else

                    L = L
                End If
100:        Next L
110:    Next t


    End Sub
    ''' <summary>
    ''' Copies career totals for the batter in roster slot sP into stats row sS. BatRosterID maps
    ''' the slot to glBattersDB, its UID leads to glUIDDB, and BatID picks the glPStatsB row that
    ''' fills Stat_Tracking 1 to 9, 11, 12 and 14 to 16. Stat_Tracking 10, 13 and 17 sum glPStatsF
    ''' columns over each fielding position that has an entry; they are added to, so two calls for
    ''' one row double them. A BatID or FieldID of 0 copies nothing for it.
    ''' </summary>
    Sub FindCumStats(sT As Integer, sP As Integer, sS As Integer)
        Dim UID As Integer, TBC As Integer, f As Integer

20:     UID = glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(sP)).UID
130:    TBC = glUIDDB(UID).BatID
140:    If TBC > 0 Then
150:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(1) = glPStatsB(TBC).Data(7, 0, 0)    's
160:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(2) = glPStatsB(TBC).Data(8, 0, 0)    'd
170:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(3) = glPStatsB(TBC).Data(9, 0, 0)    't
180:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(4) = glPStatsB(TBC).Data(22, 0, 0)   'GDP
190:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(5) = glPStatsB(TBC).Data(19, 0, 0)   'sf
200:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(6) = glPStatsB(TBC).Data(20, 0, 0)   'sb
210:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(7) = glPStatsB(TBC).Data(21, 0, 0)
220:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(8) = glPStatsB(TBC).Data(23, 0, 0)   'SH

710:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(9) = glPStatsB(TBC).Data(10, 0, 0)

715:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(11) = glPStatsB(TBC).Data(11, 0, 0)

717:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(12) = glPStatsB(TBC).Data(12, 0, 0)

727:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(14) = glPStatsB(TBC).Data(4, 0, 0)
728:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(15) = glPStatsB(TBC).Data(6, 0, 0)
730:        glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(16) = glPStatsB(TBC).Data(13, 0, 0)

        End If
250:    For f = 1 To 9
260:        TBC = glUIDDB(UID).FieldID(f)   'Fielding Cum stas
270:        If TBC > 0 Then
280:            glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(10) += (glPStatsF(TBC).Data(7, 0))
290:            glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(13) += (glPStatsF(TBC).Data(14, 0))
300:            glGA(glData.RTSGame).Team(sT).BatStats(sS).Stat_Tracking(17) += (glPStatsF(TBC).Data(18, 0))
            End If
310:    Next f

    End Sub
    ''' <summary>
    ''' Pitching counterpart of FindCumStats. PitchRosterID maps roster slot sP to glPitchersDB, and
    ''' the UID's PitchID picks the glPStatsP row whose columns are assigned to the Track fields of
    ''' stats row sS. A PitchID of 0 leaves those fields unchanged.
    ''' </summary>
    Sub FindCumStatsP(sT As Integer, sP As Integer, sS As Integer)
        Dim UID As Integer, TBC As Integer, f As Integer

20:     UID = glPitchersDB(glGA(glData.RTSGame).Team(sT).PitchRosterID(sP)).UID
130:    TBC = glUIDDB(UID).PitchID
140:    If TBC > 0 Then
410:        glGA(glData.RTSGame).Team(sT).PitchStats(sS).Track_Balk = glPStatsP(TBC).Data(25, 0, 0)
420:        glGA(glData.RTSGame).Team(sT).PitchStats(sS).Track_WP = glPStatsP(TBC).Data(20, 0, 0)
430:        glGA(glData.RTSGame).Team(sT).PitchStats(sS).Track_IBB = glPStatsP(TBC).Data(17, 0, 0)
440:        glGA(glData.RTSGame).Team(sT).PitchStats(sS).Track_HBP = glPStatsP(TBC).Data(19, 0, 0)
450:        glGA(glData.RTSGame).Team(sT).PitchStats(sS).Track_K = glPStatsP(TBC).Data(18, 0, 0)
460:        glGA(glData.RTSGame).Team(sT).PitchStats(sS).Track_W = glPStatsP(TBC).Data(3, 0, 0)
470:        glGA(glData.RTSGame).Team(sT).PitchStats(sS).Track_L = glPStatsP(TBC).Data(4, 0, 0)
480:        glGA(glData.RTSGame).Team(sT).PitchStats(sS).Track_BS_Cum = glPStatsP(TBC).Data(33, 0, 0)
490:        glGA(glData.RTSGame).Team(sT).PitchStats(sS).Track_Hold_Cum = glPStatsP(TBC).Data(34, 0, 0)

        End If

    End Sub
    ''' <summary>
    ''' Sets the automatic play flags only when glInternet is not connected: AutoSub, AutoDecide and
    ''' AutoAtBat on, with AutoReRoll always False. With NoGames above 0, GSAI automates each side
    ''' whose team has ControlNew False; without GSAI, every flag is turned off for both sides. With
    ''' NoGames of 0 or less, AutoAI automates the side opposite a ControlNew team. Otherwise the
    ''' flags are left as they are.
    ''' </summary>
    Sub SetAutoAIOptions()
        If glInternet.Connected = False Then
            If glRTS.NoGames > 0 Then
                If glUserOptions.GSAI Then
2025:               If glTeamsDB(glGA(glData.RTSGame).Team(0).id).ControlNew = False Then
2030:                   glGame(glData.RTSGame).AutoOptions.AutoSub(0) = True
2040:                   glGame(glData.RTSGame).AutoOptions.AutoDecide(0) = True
2050:                   glGame(glData.RTSGame).AutoOptions.AutoAtBat(0) = True
2055:                   glGame(glData.RTSGame).AutoOptions.AutoReRoll(0) = False
                    End If

                    If glTeamsDB(glGA(glData.RTSGame).Team(1).id).ControlNew = False Then
2060:                   glGame(glData.RTSGame).AutoOptions.AutoSub(1) = True
2070:                   glGame(glData.RTSGame).AutoOptions.AutoDecide(1) = True
2080:                   glGame(glData.RTSGame).AutoOptions.AutoAtBat(1) = True
2085:                   glGame(glData.RTSGame).AutoOptions.AutoReRoll(1) = False
                    End If
2086:           Else
2090:               glGame(glData.RTSGame).AutoOptions.AutoSub(0) = False
2100:               glGame(glData.RTSGame).AutoOptions.AutoDecide(0) = False
2110:               glGame(glData.RTSGame).AutoOptions.AutoAtBat(0) = False
2115:               glGame(glData.RTSGame).AutoOptions.AutoReRoll(0) = False
2120:               glGame(glData.RTSGame).AutoOptions.AutoSub(1) = False
2130:               glGame(glData.RTSGame).AutoOptions.AutoDecide(1) = False
2140:               glGame(glData.RTSGame).AutoOptions.AutoAtBat(1) = False
2145:               glGame(glData.RTSGame).AutoOptions.AutoReRoll(1) = False
                End If
            Else
20655:          If glUserOptions.AutoAI Then

2095:               If glTeamsDB(glGA(glData.RTSGame).Team(1).id).ControlNew = True Then
                        ' Team 1's ControlNew sets side 0's flags here, and team 0's sets side 1's
                        ' below.
                        glGame(glData.RTSGame).AutoOptions.AutoSub(0) = True
                        glGame(glData.RTSGame).AutoOptions.AutoDecide(0) = True
                        glGame(glData.RTSGame).AutoOptions.AutoAtBat(0) = True
2125:                   glGame(glData.RTSGame).AutoOptions.AutoReRoll(0) = False
                    End If
2126:               If glTeamsDB(glGA(glData.RTSGame).Team(0).id).ControlNew = True Then
                        glGame(glData.RTSGame).AutoOptions.AutoSub(1) = True
                        glGame(glData.RTSGame).AutoOptions.AutoDecide(1) = True
2150:                   glGame(glData.RTSGame).AutoOptions.AutoAtBat(1) = True
2155:                   glGame(glData.RTSGame).AutoOptions.AutoReRoll(1) = False
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the slot (1 to 200) in the team's game list that holds game id sStop, or 0 when none
    ''' does, since that is the function's default. Example: game id 512 stored in Games(37) returns
    ''' 37. SetGameStuff, SetPitcherStartFatigue and SetGameClosers use it to index per-game profile
    ''' data.
    ''' </summary>
    Function fGetTeamGameNo(sT As Integer, sStop As Integer) As Integer

        'is to get the team game number for checking if the SS had enough down time before he ever played a defensive game.  It may be better to set it up before the player ever gets into the game roster, but I left it at this so it does not get screwed up
        Dim G As Integer
10:     For G = 1 To 200

20:         If glTeamGamesDB(sT).Games(G) = sStop Then
                fGetTeamGameNo = G
30:             Exit For

40:         End If

50:     Next G

    End Function
    ''' <summary>
    ''' True when, before the first schedule entry after this game dated on another day, an
    ''' unarchived game other than this one involves the team.
    ''' </summary>
    Function fIsNextGameToday(sT As Integer) As Boolean
        'checks to see if he plays in the next game today.  If he does, then we can reserve him for the game today
        fIsNextGameToday = False
        ' Only day and month are compared, not year. Same-day entries listed before this game also
        ' count, and a different-day entry ends the scan only when it comes after this game's
        ' index.
        Dim G As Integer
10:     For G = 1 To glScheduleDB.Count - 1
20:         If [glScheduleDB](G).Day = [glScheduleDB]([glGA](glData.RTSGame).id).Day And [glScheduleDB](G).Month = [glScheduleDB]([glGA](glData.RTSGame).id).Month Then
30:             If [glScheduleDB](G).Team(0) = [glGA](glData.RTSGame).Team(sT).id Or [glScheduleDB](G).Team(1) = [glGA](glData.RTSGame).Team(sT).id Then  'if this game is with his team
40:                 If [glGA](glData.RTSGame).id <> G Then  'if it is not this game, return true
50:                     If glScheduleDB(G).Archived = False Then 'has not been played
60:                         fIsNextGameToday = True
90:                         Exit For
                        End If
                    End If
                End If
            Else
150:            If G > [glGA](glData.RTSGame).id Then Exit For
            End If
        Next G


    End Function



End Module
