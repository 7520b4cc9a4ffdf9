''' <summary>
''' Archives a finished game's pitching into the season stores, for both sides. ArchivePitchers
''' first adds each team's combined line (PitchStats slot 0) to the team totals. It then handles
''' each pitcher slot in order. SavePitchStats adds the slot to the career row and records the
''' game's workload. SavePitchLog appends a per-game log row, and FindPEO fills that row's entry and
''' exit fields from the play-by-play. SavePitchStats_Team_Player adds the slot to a per-team row.
''' AddPitchGameStat and the Calc functions share one layout: counting stats are accumulated by
''' split (0 to 2) and by conference (the team's own, then 0), and every rate is recomputed from
''' those totals.
''' </summary>
Module Archive_Pitchers
    Public Sub ArchivePitchers()
        Dim x As Integer, y As Integer
        Dim TeamID As Integer
        Dim PitchingList As Integer
        Dim R As c_PitchersDB
        Dim GameNo As Integer

        ' Each side is processed independently; the team's combined line goes to the team totals
        ' before any individual pitcher is archived.
        For x = 0 To 1
            SavePitchStats_Team(x)

            TeamID = glGA(glData.RTSGame).Team(x).id
            ' Counts the pitchers whose Team matches this side, starting at index 1. The count is
            ' compared below with the Roster25P limit.
            PitchingList = 0
            For y = 1 To glPitchersDB.Count - 1
                R = glPitchersDB(y)
                If R.Team = TeamID Then
                    PitchingList += 1
                End If
                R = Nothing
            Next

            GameNo = fGetTeamGameNo(glGA(glData.RTSGame).Team(x).id, glGA(glData.RTSGame).id)

            ' Slot 0 is the team's combined line, so individual pitchers start at slot 1. A slot
            ' with id 0 is skipped.
            For y = 1 To glGA(glData.RTSGame).Team(x).PitchStats.Count - 1
                If glGA(glData.RTSGame).Team(x).PitchStats(y).id > 0 Then
                    ' SavePitchStats must run before SavePitchLog. It allocates the pitcher's
                    ' career row when none exists, and it updates that row's running ERA, which
                    ' SavePitchLog copies into the log.
                    SavePitchStats(x, y, glGA(glData.RTSGame).Team(x).PitchStats(y).id, GameNo)
                    SavePitchLog(x, y, glGA(glData.RTSGame).Team(x).PitchStats(y).id)
                    SavePitchStats_Team_Player(x, y, glGA(glData.RTSGame).Team(x).PitchStats(y).id)

                    ' Missed is set from InjurePitcher25 only under the Roster25 option, outside
                    ' an import, and when the side's pitcher count exceeds Roster25P. For example,
                    ' with a limit of 12 and 13 pitchers listed, every pitcher who appeared is
                    ' passed to InjurePitcher25.
                    If glSeasonOptions.Roster25 And Not glData.Import Then
                        If PitchingList > glSeasonOptions.Roster25P Then
                            glGA(glData.RTSGame).Team(x).PitchStats(y).Missed = InjurePitcher25(glGA(glData.RTSGame).Team(x).PitchStats(y).id, x, GameNo)
                        End If
                    End If
                End If
            Next

        Next
    End Sub
    ''' <summary>
    ''' Scans the play-by-play for plays where the opponent bats, and fills the entry and exit
    ''' fields of the newest glLogP row. It therefore needs SavePitchLog to have appended that row
    ''' first. ID is compared with each play's Pitcher value, which here is the pitching slot
    ''' number.
    ''' </summary>
    Public Sub FindPEO(ByVal ID As Integer, ByVal iT As Integer)
        Dim X As Integer

        For X = 1 To glGA(glData.RTSGame).PBP.Count - 1
            Dim R As c_PBP = glGA(glData.RTSGame).PBP(X)

            If R.BatTeam = (1 - iT) Then
                If R.Pitcher = ID Then
                    ' Entry is recorded once, on the first matching play, because Data(54) then
                    ' becomes nonzero.
                    If glLogP(glLogP.Count - 1).Data(54) = 0F Then
                        glLogP(glLogP.Count - 1).Data(54) = R.Inns
                        ' Data(32) is set to -1 when the pitcher starts a fresh half-inning.
                        ' Because Or does not short-circuit, PBP(X - 1) is read even when X is 1,
                        ' so PBP(0) must exist.
                        If Not glGA(glData.RTSGame).PBP(X - 1).BatTeam = (1 - iT) Or X = 1 Then glLogP(glLogP.Count - 1).Data(32) = -1
                        ' Encodes the runners as a three-digit number: first base adds 100, second
                        ' adds 10, third adds 1. For example, runners on first and third give 101.
                        If R.Base(1) > 0 Then glLogP(glLogP.Count - 1).Data(33) += 100
                        If R.Base(2) > 0 Then glLogP(glLogP.Count - 1).Data(33) += 10
                        If R.Base(3) > 0 Then glLogP(glLogP.Count - 1).Data(33) += 1
                        glLogP(glLogP.Count - 1).Data(34) = R.Outs
                        ' The score margin is taken from the previous play and seen from team iT's
                        ' side. A lead of 3-1 stores 2, and a deficit stores a negative value.
                        glLogP(glLogP.Count - 1).Data(35) = glGA(glData.RTSGame).PBP(X - 1).Score(iT) - glGA(glData.RTSGame).PBP(X - 1).Score(1 - iT)
                    End If
                End If
                ' Exit is the first later opponent play, after entry was recorded, that shows a
                ' different pitcher. It is recorded only once, while Data(55) is still 0.
                If glLogP(glLogP.Count - 1).Data(54) > 0 And Not R.Pitcher = ID And glLogP(glLogP.Count - 1).Data(55) = 0 Then
                    glLogP(glLogP.Count - 1).Data(55) = R.Inns
                    ' If the previous play had the other side batting, the change came between
                    ' half-innings. The exit inning is then moved back one and Data(36) is set to
                    ' -1.
                    If Not glGA(glData.RTSGame).PBP(X - 1).BatTeam = R.BatTeam Then glLogP(glLogP.Count - 1).Data(55) = R.Inns - 1 : glLogP(glLogP.Count - 1).Data(36) = -1
                    If R.Base(1) > 0 Then glLogP(glLogP.Count - 1).Data(37) += 100
                    If R.Base(2) > 0 Then glLogP(glLogP.Count - 1).Data(37) += 10
                    If R.Base(3) > 0 Then glLogP(glLogP.Count - 1).Data(37) += 1
                    glLogP(glLogP.Count - 1).Data(38) = R.Outs
                    glLogP(glLogP.Count - 1).Data(39) = glGA(glData.RTSGame).PBP(X - 1).Score(iT) - glGA(glData.RTSGame).PBP(X - 1).Score(1 - iT)
                End If
            End If
            R = Nothing
        Next

        ' If no later pitcher appeared, the pitcher finished the game. Data(36) is set to -2, the
        ' exit inning comes from inn_2020, and the margin comes from the final team scores.
        If glLogP(glLogP.Count - 1).Data(55) = 0 Then
            glLogP(glLogP.Count - 1).Data(36) = -2
            glLogP(glLogP.Count - 1).Data(55) = glGA(glData.RTSGame).inn_2020
            glLogP(glLogP.Count - 1).Data(39) = glGA(glData.RTSGame).Team(iT).Score - glGA(glData.RTSGame).Team(1 - iT).Score
        End If
    End Sub
    ''' <summary>
    ''' Appends one 65-value log row for this pitcher and game, and indexes it under the pitcher's
    ''' UID.
    ''' </summary>
    Public Sub SavePitchLog(ByVal iT As Integer, ByVal pNO As Integer, ByVal pID As Integer)
        Dim UID As Integer = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(pID)).UID

        Dim Data As New c_Stats1_COL(65)
        glLogP.Add(Data)
        ' glLogP_Index(UID).Data(0) holds how many log rows the pitcher has. Entries 1 to that
        ' count hold the glLogP row numbers, so the second game's row index goes into Data(2).
        glLogP_Index(UID).Data(0) += 1
        glLogP_Index(UID).Data(glLogP_Index(UID).Data(0)) = glLogP.Count - 1

        Dim X As Integer, R As c_PitchStats

        X = glUIDDB(UID).PitchID

        R = glGA(glData.RTSGame).Team(iT).PitchStats(pNO)

        With glLogP(glLogP.Count - 1)
            .Data(1) = glGA(glData.RTSGame).id
            .Data(2) = UID
            .Data(53) = iT

            ' FindPEO writes into glLogP(glLogP.Count - 1), so it must run after the Add above and
            ' before any other row is appended.
            FindPEO(pNO, iT)

            ' Marks the starter (slot 1). Data(26) is set when the starter reaches 18 in IP(0)
            ' with fewer than 4 earned runs. IP values are counted in outs, as the division by 3
            ' in the rate functions shows, so 18 means six innings.
            If pNO = 1 Then
                .Data(6) = 1
                If R.IP(0) >= 18 Then
                    If R.eR(0) < 4 Then
                        .Data(26) = 1
                    End If
                End If
            End If

            If R.Track_Hold = 1 Then .Data(28) = 1 'Hold     
            If R.Track_BS = 1 Then .Data(27) = 1 'Blown SAVE

            ' Data(7) marks the last pitcher used, unless that pitcher is the starter.
            If pNO = glGA(glData.RTSGame).Team(iT).PitchStats.Count - 1 And pNO <> 1 Then .Data(7) = 1

            ' PitchStats.Count of 2 means slot 0 plus a single pitcher, so the starter went the
            ' whole game. Data(9) is added when the opponent also scored nothing.
            If pNO = 1 And glGA(glData.RTSGame).Team(iT).PitchStats.Count = 2 Then
                .Data(8) = 1
                If glGA(glData.RTSGame).Team(1 - iT).Score = 0 Then .Data(9) = 1
            End If

            ' Win, loss and Sp flags come from the schedule entry by UID, not from this game's
            ' slot numbers.
            If glScheduleDB(glGA(glData.RTSGame).id).wp = UID Then .Data(3) = 1
            If glScheduleDB(glGA(glData.RTSGame).id).LP = UID Then .Data(4) = 1
            If glScheduleDB(glGA(glData.RTSGame).id).sP = UID Then .Data(10) = 1

            .Data(5) = 1

            .Data(48) = R.BFBoostNo
            .Data(50) = R.BFOnB

            If R.EH_Stat Then
                .Data(49) = 1
            End If
            If R.PHFor Then
                .Data(52) = 1
            End If
            If R.Tired Then
                .Data(51) = 1
            End If

            ' For starters, Data(46) counts the days since the pitcher's last outing. The scan
            ' runs backward through earlier team games and stops at the first with nonzero INJ
            ' workload, which SavePitchStats records.
            If pNO = 1 Then
                Dim DayNo As Integer = fGetDayNumber(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month)
                Dim GameNo As Integer = fGetTeamGameNo(glGA(glData.RTSGame).Team(iT).id, glGA(glData.RTSGame).id)
                Dim PDayNo As Integer = 0
                Dim PrevGameNo As Integer
                For PrevGameNo = GameNo - 1 To 1 Step -1
                    If glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(pID)).Profile.INJ(PrevGameNo, 1) > 0 Then
                        If glTeamGamesDB(glGA(glData.RTSGame).Team(iT).id).Games(PrevGameNo) > 0 Then
                            PDayNo = fGetDayNumber(glScheduleDB(glTeamGamesDB(glGA(glData.RTSGame).Team(iT).id).Games(PrevGameNo)).Day, glScheduleDB(glTeamGamesDB(glGA(glData.RTSGame).Team(iT).id).Games(PrevGameNo)).Month)
                        End If
                        Exit For
                    End If
                Next
                ' -1 means no earlier outing was found, or that game's schedule slot was 0.
                ' Otherwise the result is the number of days between the games. For example, day
                ' 100 after day 95 gives 4.
                If PDayNo = 0 Then
                    .Data(46) = -1
                Else
                    .Data(46) = DayNo - PDayNo - 1
                End If

            End If

            .Data(11) = R.IP(0)
            .Data(12) = R.Hits(0, 0)
            .Data(13) = R.r(0)
            .Data(14) = R.eR(0)
            .Data(15) = R.Hits(4, 0)
            .Data(16) = R.BB(0)
            .Data(17) = R.IBB(0)
            .Data(18) = R.k(0)
            .Data(19) = R.HBP(0)
            .Data(20) = R.wp(0)
            .Data(21) = R.BF(0)
            ' Copies the season ERA from the career row, at split 0 and conference 0. That value
            ' already includes this game because SavePitchStats ran first.
            .Data(22) = glPStatsP(X).Data(22, 0, 0)

            .Data(24) = R.DP(0)
            .Data(25) = R.Balk(0)
            .Data(44) = R.Hits(2, 0)
            .Data(45) = R.Hits(3, 0)
            .Data(47) = R.MVP

            .Data(56) = R.RunOnB
            .Data(57) = R.HitONB
        End With

    End Sub

    ''' <summary>
    ''' Adds this pitcher's game to a per-team row in glPTStatsP, so a pitcher who changed teams
    ''' keeps separate totals for each team.
    ''' </summary>
    Public Sub SavePitchStats_Team_Player(ByVal iT As Integer, ByVal pNO As Integer, ByVal pID As Integer)
        Dim UID As Integer = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(pID)).UID

        Dim TeamID As Integer
        TeamID = glGA(glData.RTSGame).Team(iT).id


        Dim x As Integer
        Dim CurrentRank As Integer
        Dim I As Integer

        Dim CR As Integer = 0

        ' Up to six team entries are kept per UID. A matching team reuses its row, and the first
        ' empty entry gets a newly allocated row. If all six entries hold other teams, CR stays 0
        ' and row 0 receives the stats.
        For I = 0 To 5 Step 1
            If glUIDDB(UID).TeamPT(I) = TeamID Then
                CR = glUIDDB(UID).TeamPS(I)
                Exit For
            ElseIf glUIDDB(UID).TeamPT(I) = 0 Then
                glPTStatsP.Add(New c_Stats3_COL(45, 2, glConfDB.Count - 1))
                CR = glPTStatsP.Count - 1
                glUIDDB(UID).TeamPT(I) = TeamID
                glUIDDB(UID).TeamPS(I) = CR
                Exit For
            End If
        Next

        CurrentRank = glTeamsDB(glGA(glData.RTSGame).Team(iT).id).Conf

        ' Pass 0 writes under the team's conference and pass 1 under conference 0, each for the
        ' three splits.
        For x = 0 To 1
            If x = 1 Then CurrentRank = 0
            For I = 0 To 2
                glPTStatsP(CR).Data(1, I, CurrentRank) = UID
                ' AddPitchGameStat skips its win, loss and game-type block for a pitcher slot (id
                ' above 0), so those counts are added individually below.
                AddPitchGameStat(glPTStatsP(CR), glGA(glData.RTSGame).Team(iT).PitchStats(pNO), I, CurrentRank, iT, CR)

                If I = 0 Then
                    glPTStatsP(CR).Data(32, I, CurrentRank) += glGA(glData.RTSGame).Team(iT).PitchStats(pNO).Track_QS
                    glPTStatsP(CR).Data(33, I, CurrentRank) += glGA(glData.RTSGame).Team(iT).PitchStats(pNO).Track_BS
                    glPTStatsP(CR).Data(34, I, CurrentRank) += glGA(glData.RTSGame).Team(iT).PitchStats(pNO).Track_Hold
                    ' Row 0 also accumulates the Track counters, so it holds combined totals
                    ' across all team rows.
                    glPTStatsP(0).Data(32, I, CurrentRank) += glGA(glData.RTSGame).Team(iT).PitchStats(pNO).Track_QS
                    glPTStatsP(0).Data(33, I, CurrentRank) += glGA(glData.RTSGame).Team(iT).PitchStats(pNO).Track_BS
                    glPTStatsP(0).Data(34, I, CurrentRank) += glGA(glData.RTSGame).Team(iT).PitchStats(pNO).Track_Hold
                End If

                glPTStatsP(CR).Data(2, I, CurrentRank) = TeamID
                ' Each decision is credited by resolving the team's wp, LP or sP slot to a UID and
                ' comparing it with this pitcher's UID. A value of 0 means no such decision for
                ' this side.
                If glGA(glData.RTSGame).Team(iT).wp > 0 Then
                    If UID = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(glGA(glData.RTSGame).Team(iT).wp)).UID Then
                        glPTStatsP(CR).Data(3, I, CurrentRank) += 1
                    End If
                End If
                If glGA(glData.RTSGame).Team(iT).LP > 0 Then
                    If UID = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(glGA(glData.RTSGame).Team(iT).LP)).UID Then
                        glPTStatsP(CR).Data(4, I, CurrentRank) += 1
                    End If
                End If
                If glGA(glData.RTSGame).Team(iT).sP > 0 Then
                    If UID = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(glGA(glData.RTSGame).Team(iT).sP)).UID Then
                        glPTStatsP(CR).Data(10, I, CurrentRank) += 1
                    End If
                End If

                If pNO = 1 Then
                    glPTStatsP(CR).Data(6, I, CurrentRank) += 1
                    If glGA(glData.RTSGame).Team(iT).PitchStats.Count = 2 Then
                        glPTStatsP(CR).Data(8, I, CurrentRank) += 1
                        If glGA(glData.RTSGame).Team(1 - iT).Score = 0 Then
                            glPTStatsP(CR).Data(9, I, CurrentRank) += 1
                        End If
                    End If
                ElseIf pNO = (glGA(glData.RTSGame).Team(iT).PitchStats.Count - 1) Then
                    glPTStatsP(CR).Data(7, I, CurrentRank) += 1
                End If

            Next
        Next

    End Sub

    ''' <summary>
    ''' Adds one pitcher's game to the career row in glPStatsP, stores the game's workload and
    ''' raises highlights. Game is the team's game number.
    ''' </summary>
    Public Sub SavePitchStats(ByVal iT As Integer, ByVal pNO As Integer, ByVal pID As Integer, ByVal Game As Integer)
        Dim UID As Integer = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(pID)).UID
        Dim GN As Integer = glGameLog_P(UID).Games(0) + 1 'get next data slot

        ' Builds a key that combines team and game. Team 7 and game 345 give 70345, so game ids
        ' must stay below 10000 for keys to stay distinct.
        Dim CompID As Long = glGA(glData.RTSGame).Team(iT).id * 10000L + glGA(glData.RTSGame).id

        ' If the prior slot holds this game, it was already archived, and nothing further is saved
        ' here: no career totals and no workload for this game.
        If GN > 1 AndAlso glGameLog_P(UID).Games(GN - 1) = CompID Then Exit Sub
        glGameLog_P(UID).Games(GN) = CompID
        glGameLog_P(UID).Games(0) = GN

        ' Stores the game's IP in INJ(Game, 1). SavePitchLog later scans this to find the
        ' pitcher's previous outing.
        glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(pID)).Profile.INJ(Game, 1) = (glGA(glData.RTSGame).Team(iT).PitchStats(pNO).IP(0))

        Dim X As Integer, Y As Integer, R As c_PitchStats

        X = glUIDDB(UID).PitchID
        ' PitchID 0 means no career row yet, so one is allocated on first appearance. Row 0 is
        ' never given to a pitcher and holds combined totals.
        If X = 0 Then
            glPStatsP.Add(New c_Stats3_COL(45, 2, glConfDB.Count - 1))
            X = glPStatsP.Count - 1
            glUIDDB(UID).PitchID = X
        End If

        R = glGA(glData.RTSGame).Team(iT).PitchStats(pNO)

        ' Ten or more strikeouts raise one highlight, and twelve or more raise another along with
        ' the full line.
        If R.k(0) > 9 Then Highlight10K(glGA(glData.RTSGame).Team(iT).id, R.k(0), UID)

        If R.k(0) > 11 Then
            Highlight12K(glGA(glData.RTSGame).Team(iT).id, R.k(0), UID)
            HighlightPitchStats(R)
        End If

        ' Starter-only highlights, skipped when the game was called. The complete-game shutout
        ' passes hits as a negative number.
        If pNO = 1 And glGA(glData.RTSGame).Called = BaseBall_Game_Called.NotCalled Then
            If glGA(glData.RTSGame).Team(iT).PitchStats.Count = 2 And glGA(glData.RTSGame).Team(1 - iT).Score = 0 Then
                HighlightCGS(glGA(glData.RTSGame).Team(iT).id, 0 - R.Hits(0, 0), UID)
                HighlightPitchStats(R)
            End If

            ' Uses the opponent's total hits: zero gives a perfect game or a no-hitter, depending
            ' on fIsPerfect, and exactly one gives a one-hitter.
            If glGA(glData.RTSGame).Team(1 - iT).BatStats(0).Hits(0, 0) = 0 Then
                If fIsPerfect(iT) Then
                    HighLightPerfect(iT)
                    HighlightPitchStats(R)
                Else
                    HighLightHit0(iT)
                    HighlightPitchStats(R)
                End If
            End If

            If glGA(glData.RTSGame).Team(1 - iT).BatStats(0).Hits(0, 0) = 1 Then
                HighLightHit1(iT)
                HighlightPitchStats(R)
            End If
        End If


        Dim CurrentRank As Integer
        Dim Pass As Integer

        CurrentRank = glTeamsDB(glGA(glData.RTSGame).Team(iT).id).Conf
        For Pass = 0 To 1
            If Pass = 1 Then CurrentRank = 0
            For Y = 0 To 2

                If Y = 0 Then
                    glPStatsP(X).Data(32, Y, CurrentRank) += R.Track_QS
                    glPStatsP(X).Data(33, Y, CurrentRank) += R.Track_BS
                    glPStatsP(X).Data(34, Y, CurrentRank) += R.Track_Hold
                    glPStatsP(0).Data(32, Y, CurrentRank) += R.Track_QS
                    glPStatsP(0).Data(33, Y, CurrentRank) += R.Track_BS
                    glPStatsP(0).Data(34, Y, CurrentRank) += R.Track_Hold
                End If

                glPStatsP(X).Data(1, Y, CurrentRank) = UID
                AddPitchGameStat(glPStatsP(X), R, Y, CurrentRank, iT, X)

                If glGA(glData.RTSGame).Team(iT).wp > 0 Then
                    If UID = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(glGA(glData.RTSGame).Team(iT).wp)).UID Then
                        glPStatsP(X).Data(3, Y, CurrentRank) += 1
                    End If
                End If
                If glGA(glData.RTSGame).Team(iT).LP > 0 Then
                    If UID = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(glGA(glData.RTSGame).Team(iT).LP)).UID Then
                        glPStatsP(X).Data(4, Y, CurrentRank) += 1
                    End If
                End If
                If glGA(glData.RTSGame).Team(iT).sP > 0 Then
                    If UID = glPitchersDB(glGA(glData.RTSGame).Team(iT).PitchRosterID(glGA(glData.RTSGame).Team(iT).sP)).UID Then
                        glPStatsP(X).Data(10, Y, CurrentRank) += 1
                    End If
                End If

                If pNO = 1 Then
                    glPStatsP(X).Data(6, Y, CurrentRank) += 1
                    If glGA(glData.RTSGame).Team(iT).PitchStats.Count = 2 Then
                        glPStatsP(X).Data(8, Y, CurrentRank) += 1
                        If glGA(glData.RTSGame).Team(1 - iT).Score = 0 Then
                            glPStatsP(X).Data(9, Y, CurrentRank) += 1
                        End If
                    End If
                ElseIf pNO = (glGA(glData.RTSGame).Team(iT).PitchStats.Count - 1) Then
                    glPStatsP(X).Data(7, Y, CurrentRank) += 1
                End If

                ' After the conference 0, split 0 totals are updated, their ERA is written back to
                ' this game's pitcher slot.
                If CurrentRank = 0 And Y = 0 Then
                    glGA(glData.RTSGame).Team(iT).PitchStats(pNO).ERA = CalcERA(glPStatsP(X), 0, 0)
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Called only after the opponent had no hits. Returns False if any baserunner evidence
    ''' appears: more than 27 batters faced, a walk, a hit batter, a fielding error by this side,
    ''' opponent men left on base, or a caught stealing. For example, 27 batters faced with all of
    ''' these at 0 gives True.
    ''' </summary>
    Function fIsPerfect(ByVal iT As Integer) As Boolean
        Dim X As Boolean

        X = True
        If glGA(glData.RTSGame).Team(iT).PitchStats(0).BF(0) > 27 Then X = False
        If glGA(glData.RTSGame).Team(iT).PitchStats(0).BB(0) > 0 Then X = False
        If glGA(glData.RTSGame).Team(iT).PitchStats(0).HBP(0) > 0 Then X = False
        If glGA(glData.RTSGame).Team(iT).BatStats(0).Field.FError(0) > 0 Then X = False
        If glGA(glData.RTSGame).Team(1 - iT).LOB > 0 Then X = False
        If glGA(glData.RTSGame).Team(1 - iT).BatStats(0).CS(0) > 0 Then X = False

        fIsPerfect = X

    End Function


    ''' <summary>
    ''' Adds the team's combined line (slot 0) to glTStatsP twice: z = 1 writes to row 0, which
    ''' holds combined totals for all teams, and z = 2 writes to the team's own row. Each write is
    ''' done under the team's conference and then conference 0, for all three splits.
    ''' </summary>
    Public Sub SavePitchStats_Team(ByVal iT As Integer)
        Dim TeamID As Integer
        Dim Rank As Integer

        TeamID = glGA(glData.RTSGame).Team(iT).id
        Rank = glTeamsDB(glGA(glData.RTSGame).Team(iT).id).Conf

        Dim Stats As c_PitchStats = glGA(glData.RTSGame).Team(iT).PitchStats(0)

        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim I As Integer

        For x = 0 To 1
            If x = 1 Then Rank = 0
            For y = 0 To 2

                For z = 1 To 2
                    I = TeamID
                    If z = 1 Then I = 0

                    If y = 0 Then
                        glTStatsP(I).Data(32, y, Rank) += Stats.Track_QS
                        glTStatsP(I).Data(33, y, Rank) += Stats.Track_BS
                        glTStatsP(I).Data(34, y, Rank) += Stats.Track_Hold
                    End If

                    AddPitchGameStat(glTStatsP(I), Stats, y, Rank, iT, I)
                Next

            Next
        Next

    End Sub

    ''' <summary>
    ''' Accumulates one game into a c_Stats3_COL at one split (Pitcher) and conference (Conf), then
    ''' recomputes every rate from the new totals.
    ''' </summary>
    Public Sub AddPitchGameStat(ByRef Stats As c_Stats3_COL, ByRef GameStats As c_PitchStats, ByVal Pitcher As Integer, ByVal Conf As Integer, ByVal Team As Integer, ByVal Spot As Integer)
        With Stats

            ' id 0 marks a team's combined line. Games, the complete-game or relief split, win,
            ' loss, Sp count and shutout are then derived from the final score and the number of
            ' pitchers used.
            If GameStats.id = 0 Then
                .Data(6, Pitcher, Conf) += 1
                If glGA(glData.RTSGame).Team(Team).PitchStats.Count = 2 Then
                    .Data(8, Pitcher, Conf) += 1
                Else
                    .Data(7, Pitcher, Conf) += 1
                End If

                If glGA(glData.RTSGame).Team(Team).Score > glGA(glData.RTSGame).Team(1 - Team).Score Then
                    .Data(3, Pitcher, Conf) += 1
                    If glGA(glData.RTSGame).Team(Team).sP > 0 Then
                        .Data(10, Pitcher, Conf) += 1
                    End If
                ElseIf glGA(glData.RTSGame).Team(Team).Score < glGA(glData.RTSGame).Team(1 - Team).Score Then
                    .Data(4, Pitcher, Conf) += 1
                End If

                If glGA(glData.RTSGame).Team(1 - Team).Score = 0 And glGA(glData.RTSGame).Team(Team).PitchStats.Count = 2 Then
                    .Data(9, Pitcher, Conf) += 1
                End If

            End If

            .Data(5, Pitcher, Conf) += 1

            ' Opponent batting totals and their average are kept only at split 0 and conference 0.
            ' The average is guarded so an at-bat count of 0 leaves it unchanged.
            If Pitcher = 0 And Conf = 0 Then
                .Data(36, Pitcher, Conf) += glGA(glData.RTSGame).Team(1 - Team).BatStats(0).AB(Pitcher)
                .Data(37, Pitcher, Conf) += glGA(glData.RTSGame).Team(1 - Team).BatStats(0).Hits(0, Pitcher)
                If .Data(36, Pitcher, Conf) > 0 Then
                    .Data(35, Pitcher, Conf) = .Data(37, Pitcher, Conf) / .Data(36, Pitcher, Conf)
                End If
            End If

            .Data(11, Pitcher, Conf) += GameStats.IP(Pitcher)
            .Data(12, Pitcher, Conf) += GameStats.Hits(0, Pitcher)
            .Data(13, Pitcher, Conf) += GameStats.r(Pitcher)
            .Data(14, Pitcher, Conf) += GameStats.eR(Pitcher)
            .Data(15, Pitcher, Conf) += GameStats.Hits(4, Pitcher)
            .Data(16, Pitcher, Conf) += GameStats.BB(Pitcher)
            .Data(17, Pitcher, Conf) += GameStats.IBB(Pitcher)
            .Data(18, Pitcher, Conf) += GameStats.k(Pitcher)
            .Data(19, Pitcher, Conf) += GameStats.HBP(Pitcher)
            .Data(20, Pitcher, Conf) += GameStats.wp(Pitcher)
            .Data(21, Pitcher, Conf) += GameStats.BF(Pitcher)
            .Data(25, Pitcher, Conf) += GameStats.Balk(Pitcher)

            .Data(24, Pitcher, Conf) += GameStats.DP(Pitcher)

            .Data(38, Pitcher, Conf) += GameStats.MVP

            ' Rates are recomputed from the accumulated totals, never averaged from the game
            ' values, so they always match the stored counts.
            .Data(22, Pitcher, Conf) = CalcERA(Stats, Pitcher, Conf)
            .Data(23, Pitcher, Conf) = CalcWHIP(Stats, Pitcher, Conf)

            .Data(26, Pitcher, Conf) = CalcKBB(Stats, Pitcher, Conf)
            .Data(27, Pitcher, Conf) = CalcK9(Stats, Pitcher, Conf)
            .Data(28, Pitcher, Conf) = CalcIPG(Stats, Pitcher, Conf)
            .Data(29, Pitcher, Conf) = CalcH9(Stats, Pitcher, Conf)
            .Data(30, Pitcher, Conf) = CalcBB9(Stats, Pitcher, Conf)
            .Data(31, Pitcher, Conf) = CalcWL(Stats, Pitcher, Conf)

        End With
    End Sub

    ''' <summary>
    ''' Returns W / (W + L). For example, 6 wins and 4 losses give 0.6, and no decisions give 0.
    ''' </summary>
    Function CalcWL(ByRef Stats As c_Stats3_COL, ByVal Pitcher As Integer, ByVal Conf As Integer) As Single
        Dim W As Single
        Dim L As Single
        Dim X As Single

        X = 0

        W = Stats.Data(3, Pitcher, Conf)
        L = Stats.Data(3, Pitcher, Conf) + Stats.Data(4, Pitcher, Conf)
        If L > 0 Then X = (W / L)

        CalcWL = X
    End Function

    ''' <summary>
    ''' Walks per nine innings. IP is in outs, so dividing it by 3 gives innings. For example, 4
    ''' walks over 54 outs give 36 / 18 = 2.0. Zero innings return 0.
    ''' </summary>
    Function CalcBB9(ByRef Stats As c_Stats3_COL, ByVal Pitcher As Integer, ByVal Conf As Integer) As Single
        Dim E As Single
        Dim O As Single
        Dim X As Single

        X = 0

        E = (Stats.Data(16, Pitcher, Conf) * 9) 'Walks
        O = (Stats.Data(11, Pitcher, Conf) / 3) 'Inning
        If O > 0 Then X = E / O

        CalcBB9 = X
    End Function

    ''' <summary>
    ''' Hits per nine innings, counted the same way. For example, 10 hits in 27 outs give 90 / 9 =
    ''' 10.0.
    ''' </summary>
    Function CalcH9(ByRef Stats As c_Stats3_COL, ByVal Pitcher As Integer, ByVal Conf As Integer) As Single
        Dim E As Single
        Dim O As Single
        Dim X As Single

        X = 0

        E = (Stats.Data(12, Pitcher, Conf) * 9) 'hits
        O = (Stats.Data(11, Pitcher, Conf) / 3) 'Inning
        If O > 0 Then X = E / O

        CalcH9 = X
    End Function

    ''' <summary>
    ''' Innings per game, using outs divided by 3 over the games count. For example, 60 outs in 4
    ''' games give 5.0. No games return 0.
    ''' </summary>
    Function CalcIPG(ByRef Stats As c_Stats3_COL, ByVal Pitcher As Integer, ByVal Conf As Integer) As Single
        Dim G As Single
        Dim O As Single
        Dim X As Single

        X = 0

        O = (Stats.Data(11, Pitcher, Conf) / 3) 'Inning
        G = Stats.Data(5, Pitcher, Conf) 'Games
        If G > 0 Then X = O / G

        CalcIPG = X
    End Function

    ''' <summary>
    ''' Strikeouts per nine innings. For example, 12 strikeouts over 36 outs give 108 / 12 = 9.0.
    ''' </summary>
    Function CalcK9(ByRef Stats As c_Stats3_COL, ByVal Pitcher As Integer, ByVal Conf As Integer) As Single
        Dim E As Single
        Dim O As Single
        Dim X As Single

        X = 0

        E = Stats.Data(18, Pitcher, Conf) * 9 'Strikeouts
        O = (Stats.Data(11, Pitcher, Conf) / 3) 'Inning
        If O > 0 Then X = E / O

        CalcK9 = X
    End Function

    ''' <summary>
    ''' Strikeouts per walk. No walks return 0 even when strikeouts exist.
    ''' </summary>
    Function CalcKBB(ByRef Stats As c_Stats3_COL, ByVal Pitcher As Integer, ByVal Conf As Integer) As Single
        Dim K As Single
        Dim BB As Single
        Dim X As Single

        X = 0

        K = Stats.Data(18, Pitcher, Conf) 'Strikeouts 
        BB = Stats.Data(16, Pitcher, Conf) 'Walks
        If BB > 0 Then X = K / BB

        CalcKBB = X
    End Function

    ''' <summary>
    ''' Walks plus hits per inning. For example, 6 hits and 3 walks over 27 outs give 9 / 9 = 1.0.
    ''' </summary>
    Function CalcWHIP(ByRef Stats As c_Stats3_COL, ByVal Pitcher As Integer, ByVal Conf As Integer) As Single
        Dim E As Single
        Dim O As Single
        Dim X As Single

        X = 0

        E = Stats.Data(12, Pitcher, Conf) + Stats.Data(16, Pitcher, Conf) 'hits walks
        O = (Stats.Data(11, Pitcher, Conf) / 3) 'Inning
        If O > 0 Then X = E / O

        CalcWHIP = X
    End Function

    ''' <summary>
    ''' Earned runs per nine innings. For example, 4 earned runs over 54 outs give 36 / 18 = 2.0.
    ''' Zero outs return 0 rather than dividing by zero.
    ''' </summary>
    Function CalcERA(ByRef Stats As c_Stats3_COL, ByVal Pitcher As Integer, ByVal Conf As Integer) As Single
        Dim E As Single
        Dim O As Single
        Dim X As Single

        X = 0

        E = 9 * Stats.Data(14, Pitcher, Conf)
        O = (Stats.Data(11, Pitcher, Conf) / 3)
        If O > 0 Then X = E / O

        CalcERA = X
    End Function


End Module
