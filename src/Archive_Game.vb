' Archives a finished game held in glGA(glData.RTSGame) into its glScheduleDB record and into the
' league standings, stat and graph tables. fArchiveGame drives the work in a fixed order: it trims
' the pitching lists, rates the game and flags highlights, copies the line score, calls
' FindGameLength and fBalanceIt, runs the standings and stat archivers, builds the HR, MVP and
' best-play summaries, and then hands off to ForFeitGame, the playoff update and SetNextGame. Most
' routines read the game through glData.RTSGame and write to the schedule record indexed by that
' game's id, so that global must point at the same game for the whole run. UpdateScheduleSave and
' CheckDayOver are separate entry points, for saving a game in progress and for the end of a
' schedule day.
Option Explicit On
Option Strict On

Module Archive_Game
    ''' <summary>
    ''' Returns False unless this is a playoff or an exhibition, in which case it returns whatever
    ''' fUpdatePlayOffSchedule returns. Passing bRefresh as True re-archives the game without
    ''' running the 25-man roster checks. The schedule record is marked Archived before the stat
    ''' archivers run, and later steps read standings and pitcher stats that those archivers have
    ''' just updated, so the order of the calls matters.
    ''' </summary>
    Public Function fArchiveGame(Optional ByVal bRefresh As Boolean = False) As Boolean

        Dim bMVP As Boolean
        Dim iWP As Integer = -1
        Dim p As Integer
        Dim g As Integer
        Dim i As Integer
        Dim x, y As Integer
        Dim t As Integer
        Dim iMVP As Integer
        Dim iVP As Integer
        Dim iGame As Integer
        Dim iBestPlay As Integer


        With glGA(glData.RTSGame)

            'TEMP Put in code to solve carryover error
            'Temp added 12/1
            If .Team(0).PitchStats(.Team(0).PitchStats.Count - 1).id = 0 Then
                .Team(0).PitchStats.RemoveAt(.Team(0).PitchStats.Count - 1)
                .Team(0).PitchRosterID.RemoveAt(.Team(0).PitchRosterID.Count - 1)
            End If
            If .Team(1).PitchStats(.Team(1).PitchStats.Count - 1).id = 0 Then
                .Team(1).PitchStats.RemoveAt(.Team(1).PitchStats.Count - 1)
                .Team(1).PitchRosterID.RemoveAt(.Team(1).PitchRosterID.Count - 1)
            End If

            'get winning pitcher
            If .Team(1).Score > .Team(0).Score Then iWP = 1
            If .Team(1).Score < .Team(0).Score Then iWP = 0

            'TEMP calc
            SetFanRating()

            'FIND HISTORIC GAMES!!!
            If .inn_2020 > 14 Then
                ' The single-team checks pass that team's id as the third argument, and the
                ' combined checks further down pass 0. Row 0 of BatStats holds team totals, while
                ' the per-player loops elsewhere in this file start at 1.
                HighlightGame(51, .inn_2020, 0)
            End If

            For i = 0 To 1

                iGame = .Team(i).id

                If .Team(i).Score > 14 Then
                    HighlightGame(52, .Team(i).Score, iGame)
                End If

                If .Team(i).BatStats(0).Hits(0, 0) > 19 Then
                    HighlightGame(54, .Team(i).BatStats(0).Hits(0, 0), iGame)
                End If

                If .Team(i).Errors > 4 Then
                    HighlightGame(56, .Team(i).Errors, iGame)
                End If

                If .Team(i).BatStats(0).sB(0) > 4 Then
                    HighlightGame(58, .Team(i).BatStats(0).sB(0), iGame)
                End If

                If .Team(i).BatStats(0).CS(0) > 2 Then
                    HighlightGame(60, .Team(i).BatStats(0).CS(0), iGame)
                End If
                If .Team(i).BatStats(0).Hits(4, 0) > 3 Then
                    HighlightGame(62, .Team(i).BatStats(0).Hits(4, 0), iGame)
                End If

                ' The at-bat highlight is skipped for extra-inning games. With NoInns at 9, a game
                ' ending in the 9th qualifies and one reaching the 10th does not.
                If .inn_2020 < .NoInns + 1 Then
                    If .Team(i).BatStats(0).AB(0) > 44 Then
                        HighlightGame(64, .Team(i).BatStats(0).AB(0), iGame)
                    End If
                End If

            Next i

            If .Team(0).Score + .Team(1).Score > 24 Then
                HighlightGame(53, .Team(0).Score + .Team(1).Score, 0)
            End If

            If .Team(0).BatStats(0).Hits(0, 0) + .Team(1).BatStats(0).Hits(0, 0) > 34 Then
                HighlightGame(55, .Team(0).BatStats(0).Hits(0, 0) + .Team(1).BatStats(0).Hits(0, 0), 0)
            End If

            If .Team(0).Errors + .Team(1).Errors > 5 Then
                HighlightGame(57, .Team(0).Errors + .Team(1).Errors, 0)
            End If

            If .Team(0).BatStats(0).sB(0) + .Team(1).BatStats(0).sB(0) > 5 Then
                HighlightGame(59, .Team(0).BatStats(0).sB(0) + .Team(1).BatStats(0).sB(0), 0)
            End If

            If .Team(0).BatStats(0).CS(0) + .Team(1).BatStats(0).CS(0) > 2 Then
                HighlightGame(61, .Team(0).BatStats(0).CS(0) + .Team(1).BatStats(0).CS(0), 0)
            End If
            If .Team(0).BatStats(0).Hits(4, 0) + .Team(1).BatStats(0).Hits(4, 0) > 5 Then
                HighlightGame(63, .Team(0).BatStats(0).Hits(4, 0) + .Team(1).BatStats(0).Hits(4, 0), 0)
            End If

        End With

        With glScheduleDB(glGA(glData.RTSGame).id)

            ' Play 0 is skipped. bUndo is set, and never cleared here, if any play carries the 999
            ' marker in Ejected(0, 0).
            For g = 1 To glGA(glData.RTSGame).PBP.Count - 1
                If glGA(glData.RTSGame).PBP(g).Ejected(0, 0) = 999 Then
                    .bUndo = True
                End If
            Next g

            For t = 0 To 1
                ' Only innings 1 to 9 are copied into Score(y, t), with column 0 holding the
                ' total. In a 12-inning game, innings 10 to 12 are not stored per inning, but
                ' Score(0, t) still counts their runs.
                x = glGA(glData.RTSGame).Team(t).InnScore.Count - 1
                'cap at 9 inns
                If x > 9 Then x = 9
                For y = 1 To x
                    .Score(y, t) = glGA(glData.RTSGame).Team(t).InnScore(y)
                Next y
                .Score(0, t) = glGA(glData.RTSGame).Team(t).Score
            Next t
            .Called = glGA(glData.RTSGame).Called

            ' FindGameLength and fBalanceIt read the same glGA game and write to this schedule
            ' record.
            FindGameLength()

            'Pitchers
            If iWP > -1 Then
                'WP & LP
                If glGA(glData.RTSGame).Team(iWP).wp > 0 Then .wp = glPitchersDB(glGA(glData.RTSGame).Team(iWP).PitchRosterID(glGA(glData.RTSGame).Team(iWP).wp)).UID
                ' wp, LP and sP are indexes into a team's PitchRosterID, and 0 means none was set.
                ' The winning team supplies the winner and the starter, the losing team supplies
                ' the loser, and each index is converted to a glPitchersDB UID.
                If glGA(glData.RTSGame).Team(1 - iWP).LP > 0 Then .LP = glPitchersDB(glGA(glData.RTSGame).Team(1 - iWP).PitchRosterID(glGA(glData.RTSGame).Team(1 - iWP).LP)).UID
                'SP
                If glGA(glData.RTSGame).Team(iWP).sP > 0 Then
                    .sP = glPitchersDB(glGA(glData.RTSGame).Team(iWP).PitchRosterID(glGA(glData.RTSGame).Team(iWP).sP)).UID
                End If

            End If

            .inn = glGA(glData.RTSGame).inn_2020
            'Hits
            .Hits(0) = glGA(glData.RTSGame).Team(0).BatStats(0).Hits(0, 0)
            .Hits(1) = glGA(glData.RTSGame).Team(1).BatStats(0).Hits(0, 0)

            'Balanced Stats
            If glGA(glData.RTSGame).Scored = 1 Then
                ' When Scored is 1 the balance check is skipped and the game is taken as balanced.
                .Balanced = True
            Else
                'check to see if AB - H +OT = PO
                .Balanced = fBalanceIt()

            End If

            'Errors
            .Errors(0) = glGA(glData.RTSGame).Team(0).Errors
            .Errors(1) = glGA(glData.RTSGame).Team(1).Errors

            'Archived flag
            .Archived = True
            ' SetNextGame at the end of this function looks for the first record whose Archived
            ' flag is False, so this flag has to be set before that call.
            .inProgress = False

            'Standings
            ArchiveStandings()

            If .type = 2 Then
                ' Records with type 2 get a second standings pass on top of the normal one.
                ArchiveStandings_C()
            End If

            'Player Stats
            'Batters
            ArchiveBatters()

            'Pitchers
            ArchivePitchers()

            'Fielders
            ArchiveFielders()

            If bRefresh = False Then
                For iT = 0 To 1
                    If glSeasonOptions.Roster25 = True Then
                        ' The roster checks are skipped only when both ManageRoster and ControlNew
                        ' are set for a team. Otherwise, with Roster25 on, each team is checked.
                        If glTeamsDB(glGA(glData.RTSGame).Team(iT).id).ManageRoster And glTeamsDB(glGA(glData.RTSGame).Team(iT).id).ControlNew = True Then
                        Else
                            CheckRoster25(iT)
                            CheckRoster25Trade(iT)
                        End If
                    End If
                Next iT
            End If
            'Box Score
            ArchiveGS()

            'Team Records
            .TeamRecord(0, 0) = glStandingsDB(.Team(0)).W
            ' These records are read after ArchiveStandings has run, so they hold whatever values
            ' that call left for both teams.
            .TeamRecord(1, 0) = glStandingsDB(.Team(0)).l
            .TeamRecord(2, 0) = glStandingsDB(.Team(0)).t
            .TeamRecord(0, 1) = glStandingsDB(.Team(1)).W
            .TeamRecord(1, 1) = glStandingsDB(.Team(1)).l
            .TeamRecord(2, 1) = glStandingsDB(.Team(1)).t

            'Pitching Decisions
            If .wp > 0 Then
                ' These values are read after ArchivePitchers, looked up through the stored UIDs
                ' and each pitcher's PitchID. A UID of 0 leaves the fields unchanged.
                .WPWin = CInt(glPStatsP(glUIDDB(.wp).PitchID).Data(3, 0, 0))
                .WPLoss = CInt(glPStatsP(glUIDDB(.wp).PitchID).Data(4, 0, 0))
            End If
            If .LP > 0 Then
                .LPWin = CInt(glPStatsP(glUIDDB(.LP).PitchID).Data(3, 0, 0))
                .LPLoss = CInt(glPStatsP(glUIDDB(.LP).PitchID).Data(4, 0, 0))
            End If
            If .sP > 0 Then
                .SPS = CInt(glPStatsP(glUIDDB(.sP).PitchID).Data(10, 0, 0))
            End If


            'HR List string
            .HRString = ""

            For t = 0 To 1
                ' tempHR is declared inside the loop, so it is fresh for each team. Rows 1 to Mx
                ' hold a BatStats index in column 1 and that batter's HR count in column 2, and
                ' row 0 is unused. The array has 20 usable rows.
                Dim tempHR(20, 2) As Integer
                Dim Mx As Integer = 0
                For x = 1 To glGA(glData.RTSGame).Team(t).BatStats.Count - 1
                    If glGA(glData.RTSGame).Team(t).BatStats(x).Hits(4, 0) > 0 Then
                        Mx = Mx + 1
                        tempHR(Mx, 1) = x
                        tempHR(Mx, 2) = glGA(glData.RTSGame).Team(t).BatStats(x).Hits(4, 0)
                    End If
                Next x
                If Mx > 0 Then
                    If .HRString = "" Then
                        ' "HR: " is added only before the first team that homered, and ", "
                        ' separates the second team from the first.
                        .HRString = "HR: "
                    Else
                        .HRString &= ", "
                    End If

                    .HRString = .HRString & Trim(fGetNameTShort(glGA(glData.RTSGame).Team(t).id, False)) & " "

                    Dim bDone As Boolean = False
                    ' A bubble sort puts the batters in descending HR order. Because the swap
                    ' needs a strict <, batters with equal counts keep their lineup order. For
                    ' example, counts 1, 2, 1 become 2, 1, 1.
                    Do
                        bDone = True
                        For x = 1 To Mx - 1
                            If tempHR(x, 2) < tempHR(x + 1, 2) Then
                                bDone = False
                                p = tempHR(x, 1)
                                tempHR(x, 1) = tempHR(x + 1, 1)
                                tempHR(x + 1, 1) = p
                                p = tempHR(x, 2)
                                tempHR(x, 2) = tempHR(x + 1, 2)
                                tempHR(x + 1, 2) = p
                            End If
                        Next x
                    Loop Until bDone = True


                    'HR
                    Dim sHR As String = Trim(fGetNameTShort(glGA(glData.RTSGame).Team(t).id, False)) & ":"
                    For x = 1 To Mx
                        ' Each player is traced from the BatStats row through its id and
                        ' BatRosterID to glBattersDB, then to the UID record that holds the name.
                        sHR = " " & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(glGA(glData.RTSGame).Team(t).BatStats(tempHR(x, 1)).id)).UID).fName

                        ' The game count is shown only for multi-homer games, and the season total
                        ' Cum_HR follows in parentheses. A batter with two today and 14 on the
                        ' season reads as "fName 2 (14)", and one with a single homer reads as
                        ' "fName (14)".
                        If tempHR(x, 2) > 1 Then
                            sHR &= " " & Format(tempHR(x, 2), "")
                        End If

                        sHR &= " (" & glGA(glData.RTSGame).Team(t).BatStats(tempHR(x, 1)).Cum_HR & ")"

                        ' Commas go only between players of the same team. The last player of a
                        ' team gets none, because the separator between teams comes from the block
                        ' above.
                        If Not x = Mx Then
                            sHR &= ", "
                        End If
                        .HRString &= sHR
                    Next x
                End If
            Next t


            'MVP
            Dim tempScore As Single = 0

            ' tempScore, iMVP and iVP carry over from one stage of the MVP search to the next.
            ' Each later stage only replaces a pick when it beats the score held so far, except
            ' the shutout rule, which overrides any earlier pick.
            iMVP = 0
            iVP = 0

            Dim iH As Integer

            If glGA(glData.RTSGame).Scored = 1 Then

                ' When Scored is 1, the stored MVPTeam is used as a team index (0 or 1) and MVP as
                ' a BatRoster index into glGame. Both are converted to a UID and a team id, and
                ' the selection search below is skipped.
                iVP = glScheduleDB(glGA(glData.RTSGame).id).MVPTeam

                iH = glScheduleDB(glGA(glData.RTSGame).id).MVP

                If iH > 0 Then
                    iMVP = glGame(glData.RTSGame).glTeam(iVP).BatRoster(iH).UID
                    iVP = glGA(glData.RTSGame).Team(iVP).id
                End If

            Else

                ' bMVP True means a pick is still open to the fallback passes. A batter chosen on
                ' MVP score leaves it True, while a pitcher pick, a cycle or a shutout sets it
                ' False.
                bMVP = True

                For t = 0 To 1
                    For i = 1 To glGA(glData.RTSGame).Team(t).BatStats.Count - 1
                        With glGA(glData.RTSGame).Team(t).BatStats(i)
                            ' A batter qualifies only with more than 3 AB + BB + SH + SF. The
                            ' MVP-score comparison needs the winning team, but the cycle test
                            ' below applies to batters on either team.
                            If .AB(0) + .BB(0) + .sH(0) + .sF(0) > 3 Then

                                'MVP calc (sort of)
                                If .MVP > tempScore And t = iWP Then
                                    tempScore = .MVP
                                    iMVP = glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(.id)).UID
                                    iVP = glGA(glData.RTSGame).Team(t).id
                                End If

                                'If winning team
                                If .Hits(1, 0) > 0 Then
                                    'Only singles
                                    If glGA(glData.RTSGame).Team(t).BatStats(i).Hits(2, 0) > 0 Then
                                        If glGA(glData.RTSGame).Team(t).BatStats(i).Hits(3, 0) > 0 Then
                                            If glGA(glData.RTSGame).Team(t).BatStats(i).Hits(4, 0) > 0 Then
                                                'Actually hit the cycle
                                                tempScore = 10000
                                                iMVP = glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(.id)).UID
                                                iVP = glGA(glData.RTSGame).Team(t).id
                                                bMVP = False
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Next i


                    For i = 1 To glGA(glData.RTSGame).Team(t).PitchStats.Count - 1
                        With glGA(glData.RTSGame).Team(t).PitchStats(i)
                            ' Pitchers qualify only when on the winning team and with IP(0)
                            ' greater than 18. Each one still has to beat the running tempScore,
                            ' which may already be set by a batter.
                            If .IP(0) > 18 And t = iWP Then
                                If .MVP > tempScore Then
                                    tempScore = .MVP
                                    iMVP = glPitchersDB(glGA(glData.RTSGame).Team(t).PitchRosterID(.id)).UID
                                    iVP = glGA(glData.RTSGame).Team(t).id
                                    bMVP = False
                                End If
                            End If
                        End With
                    Next i
                Next t

                'Shutout
                If glGA(glData.RTSGame).Team(0).BatStats(0).Hits(0, 0) = 0 Then
                    ' If team 0 had no hits, team 1's first listed pitcher, PitchStats(1), becomes
                    ' MVP no matter what was chosen above. The check for team 1 runs second, so if
                    ' both teams were hitless, team 0's first pitcher wins.
                    iMVP = glPitchersDB(glGA(glData.RTSGame).Team(1).PitchRosterID(glGA(glData.RTSGame).Team(1).PitchStats(1).id)).UID
                    iVP = glGA(glData.RTSGame).Team(1).id
                    bMVP = False
                End If

                If glGA(glData.RTSGame).Team(1).BatStats(0).Hits(0, 0) = 0 Then
                    iMVP = glPitchersDB(glGA(glData.RTSGame).Team(0).PitchRosterID(glGA(glData.RTSGame).Team(0).PitchStats(1).id)).UID
                    iVP = glGA(glData.RTSGame).Team(0).id
                    bMVP = False
                End If


                If iMVP = 0 Or bMVP = True Then

                    ' iH keeps the earlier pick. The second pass runs only while iH is 0, so a
                    ' batter chosen on MVP score is kept and the loop body is skipped. tempScore
                    ' is not reset, so any new pick has to beat the score already reached.
                    iH = iMVP
                    bMVP = True

                    For t = 0 To 1
                        If iH = 0 Then
                            For i = 1 To glGA(glData.RTSGame).Team(t).BatStats.Count - 1
                                With glGA(glData.RTSGame).Team(t).BatStats(i)
                                    If .MVP > tempScore And t = iWP Then
                                        tempScore = .MVP
                                        iMVP = glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(.id)).UID
                                        iVP = glGA(glData.RTSGame).Team(t).id

                                    End If

                                    'If winning team
                                    If .Hits(1, 0) > 0 Then
                                        'Only singles
                                        If glGA(glData.RTSGame).Team(t).BatStats(i).Hits(2, 0) > 0 Then
                                            If glGA(glData.RTSGame).Team(t).BatStats(i).Hits(3, 0) > 0 Then
                                                If glGA(glData.RTSGame).Team(t).BatStats(i).Hits(4, 0) > 0 Then
                                                    'Actually hit the cycle
                                                    tempScore = 10000
                                                    iMVP = glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(.id)).UID
                                                    iVP = glGA(glData.RTSGame).Team(t).id

                                                End If

                                            End If
                                        End If
                                    End If
                                End With
                            Next i

                            ' In this pass pitchers from both teams compete, with no innings
                            ' minimum and no winning-team requirement.
                            For i = 1 To glGA(glData.RTSGame).Team(t).PitchStats.Count - 1
                                With glGA(glData.RTSGame).Team(t).PitchStats(i)
                                    If .MVP > tempScore Then
                                        tempScore = .MVP
                                        iMVP = glPitchersDB(glGA(glData.RTSGame).Team(t).PitchRosterID(.id)).UID
                                        iVP = glGA(glData.RTSGame).Team(t).id
                                        bMVP = False

                                    End If
                                End With
                            Next i
                        End If
                    Next t


                    'NEW 7.08
                    'if complete screw up in exhibition then just do something
                    If bMVP = True Then
                        'ideas for most points
                        'Hit, Run, RBI, HR

                        Dim tempMax As Integer = 0
                        ' This last pass ranks batters on a point total rather than their MVP
                        ' field. For example, 2 hits, 3 RBI, 1 HR and 2 runs for the winners gives
                        ' 10 + 30 + 5 + 10 + 5 = 60. Only a strictly higher total replaces the
                        ' leader, and if every batter scores 0 the earlier pick stays.
                        tempScore = 0
                        For t = 0 To 1
                            For i = 1 To glGA(glData.RTSGame).Team(t).BatStats.Count - 1
                                With glGA(glData.RTSGame).Team(t).BatStats(i)
                                    Dim tempPoints As Integer = 0

                                    tempPoints = tempPoints + .Hits(0, 0) * 5   'Hit = 5 Points

                                    tempPoints = tempPoints + .RBI(0) * 10   'RBI = 10 Points

                                    tempPoints = tempPoints + .Hits(4, 0) * 5   'HR = 5 Points

                                    tempPoints = tempPoints + .Runs(0) * 5  'Runs = 5 Points

                                    If t = iWP Then tempPoints = tempPoints + 5 'Winning = 5 more Points

                                    'Finally calc tempScore
                                    If tempPoints > tempMax Then
                                        tempMax = tempPoints
                                        tempScore = .MVP
                                        iMVP = glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(.id)).UID
                                        iVP = glGA(glData.RTSGame).Team(t).id
                                    End If

                                End With
                            Next i
                        Next t

                    End If


                End If

                'Set global so can select and reuse
                glScheduleDB(glGA(glData.RTSGame).id).MVPTeam = iVP
                glScheduleDB(glGA(glData.RTSGame).id).MVP = iMVP


            End If

            .MVPScore = CInt(tempScore)
            ' MVPString is only written when a player was found. Otherwise it keeps its earlier
            ' value, while MVPScore is always overwritten.
            If iMVP > 0 Then .MVPString = "MVP: " & fGetFullName(iMVP) & " (" & Trim(fGetNameTShort(iVP, False)) & ")"

            'Changed Rise Above to Fan Rating 4.48
            Dim tempAdv As Single = 0
            Dim tempLeverage(1) As Integer
            Dim tempLeverageMax(1) As Integer

            With glGA(glData.RTSGame)
                ' The best play is the one with the largest absolute Out(0). Because the
                ' comparison is >=, a later play that ties replaces an earlier one. If there are
                ' no plays, iBestPlay stays 0 and PBP(0) is used below.
                For i = 1 To .PBP.Count - 1
                    With .PBP(i)

                        If Math.Abs(.Out(0)) >= Math.Abs(tempAdv) Then
                            tempAdv = .Out(0)
                            iBestPlay = i
                            ' The run totals are copied before this play's own runs are added, so
                            ' PBPScore gives each team's runs before the best play. For example,
                            ' if two runs cross before it, a team's snapshot is 2.
                            tempLeverageMax(0) = tempLeverage(0)
                            tempLeverageMax(1) = tempLeverage(1)
                        End If

                        For y = 0 To 3
                            'Hit Scored (won't count Error)
                            If .BaseResult(y) = 8 Then
                                tempLeverage(.BatTeam) = tempLeverage(.BatTeam) + 1
                            End If
                            'Thrown home
                            If .ThrowBaseResult(y) = 8 Then
                                tempLeverage(.BatTeam) = tempLeverage(.BatTeam) + 1
                            End If
                        Next y

                    End With
                Next i


                With .PBP(iBestPlay)
                    Select Case .BatTeam
                        Case 0
                            ' The inning's sign records the batting side: negative when team 0
                            ' bats, positive when team 1 bats. UpdateScheduleSave treats team 0
                            ' batting as the top of the inning.
                            glScheduleDB(glGA(glData.RTSGame).id).PBPInn = -.Inns

                        Case 1
                            glScheduleDB(glGA(glData.RTSGame).id).PBPInn = .Inns

                    End Select

                    glScheduleDB(glGA(glData.RTSGame).id).PBPOuts = .Outs
                    ' PBPBase is three characters for first, second and third base in that order.
                    ' Runners on first and third give "101".
                    If .Base(1) > 0 Then
                        glScheduleDB(glGA(glData.RTSGame).id).PBPBase = "1"
                    Else
                        glScheduleDB(glGA(glData.RTSGame).id).PBPBase = "0"
                    End If
                    If .Base(2) > 0 Then
                        glScheduleDB(glGA(glData.RTSGame).id).PBPBase &= "1"
                    Else
                        glScheduleDB(glGA(glData.RTSGame).id).PBPBase &= "0"
                    End If
                    If .Base(3) > 0 Then
                        glScheduleDB(glGA(glData.RTSGame).id).PBPBase &= "1"
                    Else
                        glScheduleDB(glGA(glData.RTSGame).id).PBPBase &= "0"
                    End If
                    glScheduleDB(glGA(glData.RTSGame).id).PBPScore(0) = tempLeverageMax(0)
                    glScheduleDB(glGA(glData.RTSGame).id).PBPScore(1) = tempLeverageMax(1)
                    g = .BatTeam
                    i = .Batter
                    ' The play's Batter and Pitcher are BatStats and PitchStats indexes. Each goes
                    ' through the stat row's id to the roster id, and the pitcher is taken from
                    ' the fielding team, 1 - g.
                    i = glGA(glData.RTSGame).Team(g).BatStats(i).id
                    glScheduleDB(glGA(glData.RTSGame).id).PBPBatter = glGA(glData.RTSGame).Team(g).BatRosterID(i)
                    i = .Pitcher
                    i = glGA(glData.RTSGame).Team(1 - g).PitchStats(i).id
                    glScheduleDB(glGA(glData.RTSGame).id).PBPPitcher = glGA(glData.RTSGame).Team(1 - g).PitchRosterID(i)
                    glScheduleDB(glGA(glData.RTSGame).id).PBPScoring = fGetScoring_Long(iBestPlay, True)

                    For y = 0 To 3
                        'Hit Scored (won't count Error)
                        If .BaseResult(y) = 8 Then
                            ' PBPRuns is added to, not reset here, so it builds on whatever value
                            ' the record already holds.
                            glScheduleDB(glGA(glData.RTSGame).id).PBPRuns += 1
                        End If
                        'Thrown home
                        If .ThrowBaseResult(y) = 8 Then
                            glScheduleDB(glGA(glData.RTSGame).id).PBPRuns += 1
                        End If
                    Next y


                End With

                'Check for ForFeit
                ForFeitGame(.id)

                'Update Playoff/ROund Robin Schedule
                If glMiscDB.Playoff = False Then
                    ' Outside the playoffs the playoff schedule is updated only in exhibition
                    ' mode, and that is the only other case that sets the return value.
                    If glSeasonOptions.Exhibition = True Then
                        fArchiveGame = fUpdatePlayOffSchedule()
                    End If
                Else
                    fArchiveGame = fUpdatePlayOffSchedule()
                End If


                'Find Next game # (used by all screens)
                SetNextGame()

            End With

        End With

    End Function
    ''' <summary>
    ''' glSeasonOptions.ForFeit is a colon-separated string: field 0 is the game id, fields 1 and 2
    ''' are team ids, and field 3 is the winning team's id. For "12:3:7:7", game 12 gives team 7 a
    ''' win and a home win, and team 3 a loss and a road loss. The change is made only when all
    ''' three guards pass, and bForFeited stops it from being applied twice.
    ''' </summary>
    Public Sub ForFeitGame(ByVal iG As Integer)

        Dim s() As String

        If glSeasonOptions.ForFeit = "" Then Exit Sub
        If glSeasonOptions.bForFeited Then Exit Sub
        If glSeasonOptions.RealLU = False Then Exit Sub

        ' Fewer than four colon-separated fields make the s(3) read fail once the game id matches.
        s = Split(glSeasonOptions.ForFeit, ":")

        If iG = CDbl(s(0)) Then
            glSeasonOptions.bForFeited = True
            Dim FFWin = CInt(s(3))
            For bTeam = 1 To 2

                'Archive win/loss, divison, streak, etc
                With glStandingsDB(CInt(s(bTeam)))
                    If CDbl(s(bTeam)) = FFWin Then
                        .W += 1
                        ' The team in field 2 is counted as home (HW and HL) and the team in field
                        ' 1 as road (RW and RL).
                        If bTeam = 2 Then
                            .HW += 1
                        Else
                            .RW += 1
                        End If

                        ' Streak is positive for a winning run and negative for a losing run. A
                        ' result against the current direction restarts it at 1 or -1.
                        If .Streak > 0 Then
                            .Streak += 1
                        Else
                            .Streak = 1
                        End If

                        ' L10 keeps the last ten results, newest first. The string is shifted
                        ' right by one, its tenth character is dropped, and the new result is
                        ' written into position 1. "1100101011" becomes "1110010101" after a win.
                        .L10 = " " & Left(.L10, 9)
                        Mid(.L10, 1, 1) = "1"

                    Else

                        .L += 1
                        If bTeam = 2 Then
                            .HL += 1
                        Else
                            .RL += 1
                        End If

                        If .Streak < 0 Then
                            .Streak -= 1
                        Else
                            .Streak = -1
                        End If

                        .L10 = " " & Left(.L10, 9)
                        Mid(.L10, 1, 1) = "0"
                    End If

                    ' Ties count as half a win. With W = 6, L = 3 and T = 1, PCT = 6.5 / 10 =
                    ' .650. A team with no decisions keeps its old PCT.
                    If .W + .L + .T > 0 Then .PCT = CSng((.W + .t / 2) / (.W + .L + .T))

                    ' The division is re-sorted before DivPos, GB and DivTie are copied into the
                    ' graph table below.
                    SortDiv(glTeamsDB(CInt(s(bTeam))).Div)


                    'TGB Graph
                    Dim iZ As Integer
                    Dim iP As Integer
                    ' Games(0) holds the team's game count and Games(1..n) the schedule ids. Only
                    ' the first slot matching this game is filled.
                    iZ = CInt(glTeamGamesDB(CInt(s(bTeam))).Games(0)) 'Total # of games

                    For iP = 1 To iZ
                        If iG = glTeamGamesDB(CInt(s(bTeam))).Games(iP) Then

                            glTGBDB(CInt(s(bTeam))).Data(0, iP) = glStandingsDB(CInt(s(bTeam))).DivPos
                            glTGBDB(CInt(s(bTeam))).Data(1, iP) = glStandingsDB(CInt(s(bTeam))).GB
                            glTGBDB(CInt(s(bTeam))).Data(2, iP) = glStandingsDB(CInt(s(bTeam))).DivTie
                            glTGBDB(CInt(s(bTeam))).Data(5, iP) = glStandingsDB(CInt(s(bTeam))).Streak
                            'If tied for 1st, reset to zero (just to keep consistent)
                            If glStandingsDB(CInt(s(bTeam))).GB = 0 Then
                                ' When GB is 0, the slot takes GBAhead instead, so a first-place
                                ' team's graph point is its lead.
                                glTGBDB(CInt(s(bTeam))).Data(1, iP) = glStandingsDB(CInt(s(bTeam))).GBAhead
                            End If
                            Exit For
                        End If
                    Next iP
                End With
            Next bTeam
        End If


    End Sub
    Public Sub SetNextGame()
        'Find next game (for schedule)
        Dim iGame As Integer = 1

        ' If every game from index 1 on is archived, NextGame becomes Count, one past the last
        ' index. Index 0 is never checked.
        glMiscDB.NextGame = glScheduleDB.Count
        For gg = iGame To glScheduleDB.Count - 1
            If glScheduleDB(gg).Archived = False Then
                glMiscDB.NextGame = gg
                Exit For
            End If
        Next gg

    End Sub

    ''' <summary>
    ''' Writes the state of a game in progress to its schedule record, for a partial save. Unlike
    ''' fArchiveGame, it takes the game as the RTS argument rather than glData.RTSGame, sets
    ''' inProgress, and reuses HRString as a description of the current situation.
    ''' </summary>
    Public Sub UpdateScheduleSave(ByVal RTS As Integer)

        'Now UPDATE Schedule DB (for partial save and updating finished game stats)
        With glScheduleDB(glGA(RTS).id)

            For x = 0 To 1
                ' This uses the same 9-inning cap as fArchiveGame, with the running total stored
                ' in Score(0, x).
                Dim y As Integer = glGA(RTS).Team(x).InnScore.Count - 1
                'cap at 9 inns
                If y > 9 Then y = 9

                For z = 1 To y
                    .Score(z, x) = glGA(RTS).Team(x).InnScore(z)
                Next z
                .Score(0, x) = glGA(RTS).Team(x).Score


            Next x
            'Pitchers
            .wp = fGetPitcher(0, RTS).id
            ' wp and LP take the id of whatever fGetPitcher returns for team 0 and team 1, not a
            ' winning and a losing pitcher.
            .LP = fGetPitcher(1, RTS).id

            .inn = glGA(RTS).inn_2020

            .inProgress = True

            .Hits(0) = glGA(RTS).Team(0).BatStats(0).Hits(0, 0)
            .Hits(1) = glGA(RTS).Team(1).BatStats(0).Hits(0, 0)

            .Errors(0) = glGA(RTS).Team(0).Errors
            .Errors(1) = glGA(RTS).Team(1).Errors

            'Team Records
            .TeamRecord(0, 0) = glStandingsDB(.Team(0)).W
            .TeamRecord(1, 0) = glStandingsDB(.Team(0)).l
            .TeamRecord(2, 0) = glStandingsDB(.Team(0)).t
            .TeamRecord(0, 1) = glStandingsDB(.Team(1)).W
            .TeamRecord(1, 1) = glStandingsDB(.Team(1)).l
            .TeamRecord(2, 1) = glStandingsDB(.Team(1)).t

            If glGame(RTS).Bat = 0 Then
                'Bat team
                .HRString = "Top of "
            Else
                .HRString = "Bottom of "
            End If
            .HRString &= fGetTH(glGA(RTS).inn_2020)

            ' Out counts other than 0, 1 or 2 add no text, and the base situation still follows. A
            ' typical result is "Bottom of " + fGetTH(inning) + ", 1 Out, " + the text from
            ' fGetBaseSituationNow.
            Select Case glGame(RTS).Outs
                Case 0
                    .HRString &= ", Nobody Out"
                Case 1
                    .HRString &= ", 1 Out"
                Case 2
                    .HRString &= ", 2 Outs"
            End Select

            .HRString &= ", " & fGetBaseSituationNow(RTS)


        End With


    End Sub

    ''' <summary>
    ''' Estimates GameLength from event counts. iB adds both teams' plate-appearance totals (AB, BB,
    ''' HBP, SF, SH) to steals, caught stealing, balks, wild pitches and passed balls. iP counts the
    ''' pitchers each team used.
    ''' </summary>
    Public Sub FindGameLength()

        Dim iB As Integer
        Dim iBF As Single
        Dim y As Integer
        Dim iP As Integer

        For x = 0 To 1
            iB = iB + glGA(glData.RTSGame).Team(x).BatStats(0).AB(0)
            iB = iB + glGA(glData.RTSGame).Team(x).BatStats(0).BB(0)
            iB = iB + glGA(glData.RTSGame).Team(x).BatStats(0).HBP(0)
            iB = iB + glGA(glData.RTSGame).Team(x).BatStats(0).sF(0)
            iB = iB + glGA(glData.RTSGame).Team(x).BatStats(0).sH(0)
            iB = iB + glGA(glData.RTSGame).Team(x).BatStats(0).sB(0)
            iB = iB + glGA(glData.RTSGame).Team(x).BatStats(0).CS(0)
            iB = iB + glGA(glData.RTSGame).Team(x).PitchStats(0).Balk(0)
            iB = iB + glGA(glData.RTSGame).Team(x).PitchStats(0).wp(0)
            iB = iB + glGA(glData.RTSGame).Team(x).BatStats(0).Field.PB

            'PITCHING TIMES... more pitching costs more time (.3 sec per pitch)
            iP = iP + (glGA(glData.RTSGame).Team(x).PitchStats.Count - 1)

        Next

        ' The per-event factor rises with the schedule year, except for a dip in the 1971–1980
        ' band. Every year after 1980 uses 2.07.
        Select Case glScheduleDB(glGA(glData.RTSGame).id).Year
            Case Is <= 1930 'day, fast
                iBF = 1.55
            Case Is <= 1940
                iBF = 1.6
            Case Is <= 1950
                iBF = 1.8
            Case Is <= 1960 'game faster, more pitches, 
                iBF = 1.92
            Case Is <= 1970 '1970s 
                iBF = 1.94
            Case Is <= 1980 'time goes down 1980s+
                iBF = 1.88
            Case Is <= 1990
                iBF = 2.07
            Case Is <= 2000
                iBF = 2.07
            Case Else
                iBF = 2.07
        End Select

        ' The factor is scaled by (100 + fRand(21) - 11) percent, so repeated runs on the same
        ' game can give different lengths.
        iBF = CSng(iBF * ((100 + fRand(21) - 11) / 100))
        ' Each pitcher used adds 3. For example, 80 events at 2.07 plus 5 pitchers gives 165.6 +
        ' 15 = 180.6, which rounds to 181.
        y = CInt(Math.Round(iBF * iB + (3 * iP), 0))

        'Innings
        Select Case glGA(glData.RTSGame).inn_2020
            Case Is > 9
                ' Each inning past the 9th adds 1.
                y = y + (glGA(glData.RTSGame).inn_2020 - 9)

        End Select


        'Scores
        Dim sS As Integer = glGA(glData.RTSGame).Team(0).Score + glGA(glData.RTSGame).Team(1).Score
        Select Case sS
            Case Is > 10
                'add for high scoring games
                y = CInt(y + (glGA(glData.RTSGame).Team(0).Score + glGA(glData.RTSGame).Team(1).Score - 10) / 2)
            Case Else
                'reduce for low scoring games
                y = CInt(y - (10 - (glGA(glData.RTSGame).Team(0).Score + glGA(glData.RTSGame).Team(1).Score)) / 2)
        End Select

        glScheduleDB(glGA(glData.RTSGame).id).GameLength = y


    End Sub

    ''' <summary>
    ''' Adds each play's absolute Out(0) onto the record's current FanRating, then turns the sum
    ''' into an average times 100. A sum of 3.2 over 80 plays gives 4. BestPlay is compared against
    ''' its existing value, so a play only becomes BestPlayNo if it beats what the record already
    ''' holds.
    ''' </summary>
    Public Sub SetFanRating()
        'Figures Out Fan Rating (4.48)
        For iPBP = 1 To glGA(glData.RTSGame).PBP.Count - 1
            glScheduleDB(glGA(glData.RTSGame).id).FanRating = glScheduleDB(glGA(glData.RTSGame).id).FanRating + System.Math.Abs(glGA(glData.RTSGame).PBP(iPBP).Out(0))
            If System.Math.Abs(glGA(glData.RTSGame).PBP(iPBP).Out(0)) > glScheduleDB(glGA(glData.RTSGame).id).BestPlay Then
                'Figure out which bad plays to eliminate from being considered top
                Select Case glGA(glData.RTSGame).PBP(iPBP).Result
                    ' Plays with these result codes still count toward FanRating, but can never
                    ' become BestPlay.
                    Case 18, 21, 23, 24, 25, 26, 33, 34 'CS, SBS, Bal W, Bal HP, Wild, PB, FO, Outs
                        'do nothing, no bad plays
                    Case Else
                        glScheduleDB(glGA(glData.RTSGame).id).BestPlay = System.Math.Abs(glGA(glData.RTSGame).PBP(iPBP).Out(0))
                        glScheduleDB(glGA(glData.RTSGame).id).BestPlayNo = iPBP
                End Select
            End If
        Next iPBP
        'Average Fan Rating
        If glGA(glData.RTSGame).PBP.Count - 1 > 0 Then
            glScheduleDB(glGA(glData.RTSGame).id).FanRating = CInt(Math.Round(glScheduleDB(glGA(glData.RTSGame).id).FanRating / (glGA(glData.RTSGame).PBP.Count - 1) * 100, 0))
        End If


    End Sub

    ''' <summary>
    ''' When no other game on the same Day is still pending, copies every same-day team's DivPos, GB
    ''' and DivTie into its glTGBDB slot for that game. Only the Day field is compared, and each
    ''' scan stops at the first game on a different day, so it relies on same-day games sitting next
    ''' to each other in the schedule.
    ''' </summary>
    Public Sub CheckDayOver()

        Dim g As Integer
        Dim tDay As Integer
        'Send Call Page to PBP & Update GS
        Dim bDayOver As Boolean
        Dim iT As Integer
        Dim iZ As Integer


        bDayOver = True

        With glScheduleDB(glGA(glData.RTSGame).id)
            'Only go thru end of same day!!!! 5.00

            tDay = .Day
            Dim tMon As Integer = .Month

            'Check previous games that day!

            'Go back to beginning of!
            For g = glGA(glData.RTSGame).id To 1 Step -1
                ' The backward scan starts at the current game itself, which counts as pending
                ' unless it is already archived or cancelled.
                If glScheduleDB(g).Day <> tDay Then
                    Exit For
                Else
                    If glScheduleDB(g).Archived = False And glScheduleDB(g).Cancelled = False Then
                        bDayOver = False
                        Exit For
                    End If
                End If
            Next g

            'Check later games that day!
            For g = glGA(glData.RTSGame).id + 1 To glScheduleDB.Count - 1
                If glScheduleDB(g).Day <> tDay Then
                    Exit For
                Else
                    If glScheduleDB(g).Archived = False And glScheduleDB(g).Cancelled = False Then
                        bDayOver = False
                        Exit For
                    End If
                End If
            Next g

            If bDayOver Then

                ' The graph data is written for every game of the day, including cancelled ones,
                ' using each team's standings as they stand now rather than as they stood after
                ' that game.
                For g = glGA(glData.RTSGame).id To 1 Step -1

                    If glScheduleDB(g).Day <> tDay Then
                        Exit For
                    End If

                    For iT = 0 To 1
                        iZ = CInt(glTeamGamesDB(glScheduleDB(g).Team(iT)).Games(0)) 'Total # of games

                        For iP = 1 To iZ
                            If g = glTeamGamesDB(glScheduleDB(g).Team(iT)).Games(iP) Then

                                If glStandingsDB(glScheduleDB(g).Team(iT)).DivPos = 0 Then
                                    glStandingsDB(glScheduleDB(g).Team(iT)).DivPos = 0 'fix a bug 1.09
                                End If
                                glTGBDB(glScheduleDB(g).Team(iT)).Data(0, iP) = glStandingsDB(glScheduleDB(g).Team(iT)).DivPos
                                glTGBDB(glScheduleDB(g).Team(iT)).Data(1, iP) = glStandingsDB(glScheduleDB(g).Team(iT)).GB
                                glTGBDB(glScheduleDB(g).Team(iT)).Data(2, iP) = glStandingsDB(glScheduleDB(g).Team(iT)).DivTie
                                'If tied for 1st, reset to zero (just to keep consistent)
                                If glStandingsDB(glScheduleDB(g).Team(iT)).GB = 0 Then
                                    ' As in ForFeitGame, GBAhead replaces GB when GB is 0.
                                    glTGBDB(glScheduleDB(g).Team(iT)).Data(1, iP) = glStandingsDB(glScheduleDB(g).Team(iT)).GBAhead
                                End If

                                Exit For
                            End If
                        Next iP

                    Next iT

                Next g

                'Do later games too!
                For g = glGA(glData.RTSGame).id + 1 To glScheduleDB.Count - 1
                    If glScheduleDB(g).Day <> tDay Then
                        Exit For
                    Else

                        For iT = 0 To 1
                            iZ = CInt(glTeamGamesDB(glScheduleDB(g).Team(iT)).Games(0)) 'Total # of games

                            For iP = 1 To iZ
                                If g = glTeamGamesDB(glScheduleDB(g).Team(iT)).Games(iP) Then

                                    If glStandingsDB(glScheduleDB(g).Team(iT)).DivPos = 0 Then
                                        glStandingsDB(glScheduleDB(g).Team(iT)).DivPos = 0 'fix a bug 1.09
                                    End If
                                    glTGBDB(glScheduleDB(g).Team(iT)).Data(0, iP) = glStandingsDB(glScheduleDB(g).Team(iT)).DivPos
                                    glTGBDB(glScheduleDB(g).Team(iT)).Data(1, iP) = glStandingsDB(glScheduleDB(g).Team(iT)).GB
                                    glTGBDB(glScheduleDB(g).Team(iT)).Data(2, iP) = glStandingsDB(glScheduleDB(g).Team(iT)).DivTie
                                    'If tied for 1st, reset to zero (just to keep consistent)
                                    If glStandingsDB(glScheduleDB(g).Team(iT)).GB = 0 Then
                                        glTGBDB(glScheduleDB(g).Team(iT)).Data(1, iP) = glStandingsDB(glScheduleDB(g).Team(iT)).GBAhead
                                    End If

                                    Exit For
                                End If
                            Next iP

                        Next iT

                    End If

                Next g

            End If

        End With
    End Sub

    ''' <summary>
    ''' Checks both teams' stats for consistency. What a team's hitters started (AB + BB + HBP + SF
    ''' + SH, plus one for each of its result-99 plays) must equal what was resolved: runs + LOB +
    ''' the opponent's putouts. For example, 34 + 3 + 0 + 1 + 0 + 1 = 39 balances with 5 + 7 + 27 =
    ''' 39. The first team that fails makes the result False, and team 1 is not checked after that.
    ''' </summary>
    Public Function fBalanceIt() As Boolean

        'AB + BB + HBP + SF + SH - H + IBB + MRA + PO + OT

        fBalanceIt = True
        Dim t As Integer
        Dim lob As Integer
        Dim iValue(2) As Integer

        For t = 0 To 1

            'LOB & Home Run Plays?
            iValue(1) = glGA(glData.RTSGame).Team(t).BatStats(0).AB(0)
            iValue(1) = iValue(1) + glGA(glData.RTSGame).Team(t).BatStats(0).BB(0)
            iValue(1) = iValue(1) + glGA(glData.RTSGame).Team(t).BatStats(0).HBP(0)
            iValue(1) = iValue(1) + glGA(glData.RTSGame).Team(t).BatStats(0).sF(0)
            iValue(1) = iValue(1) + glGA(glData.RTSGame).Team(t).BatStats(0).sH(0)

            'Count RBI w/o Run (HR not counted as out)
            For i = 1 To glGA(glData.RTSGame).PBP.Count - 1
                ' The play-by-play is scanned once per team, and only the plays where that team
                ' batted are counted.
                If glGA(glData.RTSGame).PBP(i).BatTeam = t Then
                    If glGA(glData.RTSGame).PBP(i).Result = 99 Then 'special=FC,Homerun
                        iValue(1) = iValue(1) + 1
                    End If
                End If
            Next i

            iValue(2) = glGA(glData.RTSGame).Team(t).BatStats(0).Runs(0)
            'LOB
            lob = glGA(glData.RTSGame).Team(t).LOB
            iValue(2) = iValue(2) + lob
            ' The putouts come from the other team's fielding totals, since they record outs made
            ' against the team batting.
            iValue(2) = iValue(2) + glGA(glData.RTSGame).Team(1 - t).BatStats(0).Field.PutOut(0)

            If Not iValue(1) = iValue(2) Then
                fBalanceIt = False
                Exit For
            End If

        Next t

    End Function

End Module
