' Builds season-end encyclopedia records from the loaded replay. AddTeamSummary turns each team's
' standings, schedule and roster into a year-log entry, rolls the season into franchise totals
' through AddFranchiseRecord, and into manager totals through AddManager. PlayoffTeamSummary then
' tallies the playoff schedule, labels each team's postseason result, and adds playoff wins and
' losses to franchise and manager records. Manager figures live in glEncStatsM records for four
' scopes, found through each manager's YearStat index list; fMgrScopeYears supplies the season
' count used for averaging. PlayoffTeamSummary looks up year-log entries and manager scope records
' that only the regular-season pass creates, so that pass must run first for the same year.
Imports System.Math

Partial Module Enc_Create
#Region "Season Summary Records"
    Sub PlayoffTeamSummary(ByVal iYear As Integer)
        ' Untyped array, so elements are Object. Per team, column 1 counts playoff wins, 2 counts
        ' losses, 3 holds the round of the team's last game, and 4 counts wins in the final round.
        Dim sTeam(glTeamsDB.Count - 1, 4)
        Dim iTeam As Integer, iRound As Integer
        For g = 1 To glScheduleDB.Count - 1
            With glScheduleDB(g)
                If .Cancelled Then Continue For
                iRound = .Round
                ' Round 0 is the final series, labelled WS below; it is remapped to 5 so it ranks
                ' above the numbered rounds. Column 3 is overwritten game by game, so it ends as
                ' the round of the team's last game in schedule order.
                If .Round = 0 Then iRound = 5
                sTeam(.Team(0), 3) = iRound
                sTeam(.Team(1), 3) = iRound

                Dim iW As Integer = 0
                ' A tied score leaves iW at 0, so Team(0) is credited with the win.
                If .Score(0, 1) > .Score(0, 0) Then iW = 1
                sTeam(.Team(iW), 1) += 1
                sTeam(.Team(1 - iW), 2) += 1
                If iRound = 5 Then sTeam(.Team(iW), 4) += 1
            End With
        Next g

        Dim iWSWinner As Integer = 0
        Dim iMaxWins As Integer = 0
        For t = 1 To glTeamsDB.Count - 1
            ' The strict comparison gives a tie in final-round wins to the lower team index. With
            ' no round-5 games, iWSWinner stays 0.
            If sTeam(t, 4) > iMaxWins Then iWSWinner = t : iMaxWins = sTeam(t, 4)
        Next
        Dim iWSLoser As Integer = 0
        Dim iLoserMaxWins As Integer = 0
        For t = 1 To glTeamsDB.Count - 1
            ' The runner-up is the team with the most final-round wins other than the winner.
            If sTeam(t, 4) > iLoserMaxWins And t <> iWSWinner Then iWSLoser = t : iLoserMaxWins = sTeam(t, 4)
        Next

        glEncFranchise(glEncTeams(mTeamID(iWSWinner)).Franchise).Champs += 1

        For t = 1 To glTeamsDB.Count - 1
            Dim [iF] As Integer = glEncTeams(mTeamID(t)).Franchise
            With glEncFranchise([iF])
                Dim iPlayoffs As Integer
                ' Every team in glTeamsDB gets a playoff appearance, whichever round it reached.
                .Playoffs += 1
                For y = 1 To glEncFranchise([iF]).YearLog.Count - 1
                    With glEncFranchise([iF]).YearLog(y)
                        If .Year = iYear Then
                            Select Case sTeam(t, 3)
                                Case 5
                                    ' Record.YearStat(12) counts titles.
                                    If t = iWSWinner Then .Playoff = "Won WS" : glEncFranchise([iF]).Record.YearStat(12) += 1 Else .Playoff = "Lost WS"
                                Case 4 : .Playoff = "Lost CS"
                                Case 3 : .Playoff = "Lost DS"
                                Case 2 : .Playoff = "lost WC"
                                Case 1 : .Playoff = "Lost R1"
                            End Select

                            'W/L
                            Dim iWL(2) As Integer
                            For sch = 1 To glScheduleDB.Count - 1
                                With glScheduleDB(sch)
                                    If .Cancelled Then
                                    ' Only games from the team's last round, plus round-0 games,
                                    ' are counted, and the team only matches games it played, so
                                    ' this yields its record in its final series. A tie counts as
                                    ' a loss here.
                                    ElseIf .Round = sTeam(t, 3) Or .Round = 0 Then
                                        If .Team(0) = t Then
                                            If .Score(0, 0) > .Score(0, 1) Then iWL(1) += 1 Else iWL(2) += 1
                                        End If
                                        If .Team(1) = t Then
                                            If .Score(0, 1) > .Score(0, 0) Then iWL(1) += 1 Else iWL(2) += 1
                                        End If
                                    End If
                                End With
                            Next sch

                            ' Example: a team that lost its round-4 series 2-4 ends with Playoff =
                            ' "Lost CS (2-4)".
                            .Playoff &= " (" & iWL(1) & "-" & iWL(2) & ")"
                            ' Franchise playoff totals accumulate across seasons: 8 is games, 9
                            ' wins, 10 losses, 11 win percentage. They use the final-series
                            ' record, not all playoff games.
                            glEncFranchise([iF]).Record.YearStat(8) += iWL(1)
                            glEncFranchise([iF]).Record.YearStat(9) += iWL(1)
                            glEncFranchise([iF]).Record.YearStat(8) += iWL(2)
                            glEncFranchise([iF]).Record.YearStat(10) += iWL(2)
                            glEncFranchise([iF]).Record.YearStat(11) = glEncFranchise([iF]).Record.YearStat(9) / glEncFranchise([iF]).Record.YearStat(8)
                        End If
                    End With
                Next

                'Manager Record
                'Determine primary manager name
                Dim sManager As String = ""
                For manager = 0 To 3
                    ' The last non-empty slot from 0 to 3 becomes the primary manager. A
                    ' ManagerOverride replaces it outright.
                    If glTeamsDB(t).Manager(manager) <> "" Then sManager = glTeamsDB(t).Manager(manager)
                Next
                If glTeamsDB(t).ManagerOverride <> "" Then sManager = glTeamsDB(t).ManagerOverride

                'Get C/S Name
                Dim iPos As Integer = InStr(sManager, " ")
                ' The name is split at the first space. "Joe Smith" gives iPos 4, cName "Joe", and
                ' sName from Right(9 - 3) = "Smith". A name with no space gives an empty cName and
                ' the whole name as sName.
                Dim cName As String = Trim(Left(sManager, iPos))
                Dim sName As String = Trim(Right(sManager, Len(sManager) - Len(cName)))

                'Find manager or add manager
                Dim iMgr As Integer = -1
                For m = 1 To glEncManager.Count - 1
                    ' Managers are matched by the full name string stored in UID, so two people
                    ' with the same name share one record.
                    If glEncManager(m).UID = sManager Then iMgr = m : Exit For
                Next
                If iMgr = -1 Then
                    glEncManager.Add(New c_EncManager)
                    iMgr = glEncManager.Count - 1
                    With glEncManager(iMgr)
                        .UID = sManager
                        .cName = cName
                        .sName = sName

                        ' Years is only bumped here for a manager created by this loop. Existing
                        ' managers get their seasons counted by AddManager.
                        .Years += 1
                        If iYear < .StartY Or .StartY = 0 Then .StartY = iYear
                        If iYear > .EndYear Then .EndYear = iYear
                    End With
                End If

                For s = 1 To 4
                    Dim iTeamF As Integer = 0
                    Dim iTeamT As Integer = 0
                    Dim m As Integer = 0
                    ' Scope keys: s=1 is career (all zero), 2 is franchise, 3 is year across
                    ' teams, 4 is year plus glEncTeams team. These match the records AddManager
                    ' creates.
                    Select Case s
                        Case 2
                            iTeamT = glEncTeams(mTeamID(t)).Franchise
                        Case 3
                            m = iYear
                        Case 4
                            m = iYear
                            iTeamF = mTeamID(t)
                    End Select

                    Dim iStat As Integer = 0
                    ' Scans only this manager's own stats records for the one whose Year,
                    ' Franchise and Team match the scope.
                    For [iS] = 0 To glEncManager(iMgr).YearStat.Count - 1
                        With glEncStatsM(glEncManager(iMgr).YearStat([iS]))
                            If .Year = m And .Franchise = iTeamT And .Team = iTeamF Then
                                iStat = glEncManager(iMgr).YearStat([iS])
                                Exit For
                            End If
                        End With
                    Next
                    ' No record is created here. When nothing matches, iStat stays 0 and the
                    ' totals below go to glEncStatsM(0).
                    If iStat = 0 Then
                        iStat = iStat
                    End If
                    With glEncStatsM(iStat)
                        ' Manager playoff figures use all playoff games in columns 1 and 2, unlike
                        ' the franchise figures above. For example, 7 wins and 4 losses add 11 to
                        ' index 8, 7 to 9 and 4 to 10. Index 12 counts titles.
                        .ReplayStats(8) += sTeam(t, 1) + sTeam(t, 2)
                        .ReplayStats(9) += sTeam(t, 1)
                        .ReplayStats(10) += sTeam(t, 2)
                        ' The percentage is recomputed from running totals, so it covers every
                        ' season added to this scope.
                        .ReplayStats(11) = .ReplayStats(9) / .ReplayStats(8)
                        If iWSWinner = t Then .ReplayStats(12) += 1
                        If iWSLoser = t Then

                        End If
                    End With
                Next s
            End With
        Next t
    End Sub
    Sub AddTeamSummary(ByVal iYear As Integer)
        ' Indexed by team, manager slot 1-3 and 1 win / 2 loss. iMgrCA counts each team's schedule
        ' entries seen so far, leaving out cancelled games.
        Dim iMgrPOY(glTeamsDB.Count - 1, 3, 2)
        Dim iMgrCA(glTeamsDB.Count - 1)
        For g = 1 To glScheduleDB.Count - 1
            With glScheduleDB(g)
                If .Cancelled Then Continue For
                For t = 0 To 1
                    Dim iMS As Integer = 1

                    'Calculate who is managing at the time
                    Dim iT As Integer = .Team(t)
                    ' The running count of this team's non-cancelled games gives the ordinal of
                    ' the current game, used to decide which manager slot was in charge.
                    iMgrCA(iT) += 1
                    Dim iCA As Integer = 0
                    ' With an override, every game is credited to slot 1.
                    If glTeamsDB(iT).ManagerOverride <> "" Then
                        iMS = 1
                    Else
                        ' Slots take consecutive blocks of games sized by their real W+L. If slot
                        ' 1 went 40-30, game 71 pushes past iCA=70 and falls to slot 2. Games
                        ' beyond all three slots stay with slot 1. Attribution follows schedule
                        ' order.
                        For iM = 1 To 3
                            iCA += glTeamsDB(iT).ManagerW(iM) + glTeamsDB(iT).ManagerL(iM)
                            If iMgrCA(iT) <= iCA Then iMS = iM : Exit For
                        Next iM
                    End If

                    ' A tie is recorded as a loss for both sides.
                    If .Score(0, t) > .Score(0, 1 - t) Then
                        iMgrPOY(iT, iMS, 1) += 1
                    Else
                        iMgrPOY(iT, iMS, 2) += 1
                    End If

                Next
            End With
        Next g

        Dim i As Integer
        For t = 1 To glTeamsDB.Count - 1
            ' The franchise Record is updated before this season's year-log entry is built.
            AddFranchiseRecord(t, iYear)
            Dim iEncT As Integer = mTeamID(t)
            Dim sYear As New c_EncYearLog
            With sYear
                .Year = iYear
                If iYear > glEncFranchise(glEncTeams(iEncT).Franchise).EndY Then
                    glEncFranchise(glEncTeams(iEncT).Franchise).EndY = iYear
                End If
                ' StartY is 0 until a first season is logged, so the first call always sets it.
                If iYear < glEncFranchise(glEncTeams(iEncT).Franchise).StartY Or glEncFranchise(glEncTeams(iEncT).Franchise).StartY = 0 Then
                    glEncFranchise(glEncTeams(iEncT).Franchise).StartY = iYear
                End If

                .Team = iEncT
                .League = glConfDB(glTeamsDB(t).Conf).sName
                ' The division name is appended only when it differs from the conference name.
                If glConfDB(glTeamsDB(t).Conf).sName <> glDivDB(glTeamsDB(t).Div).sName Then .League &= " " & glDivDB(glTeamsDB(t).Div).Name

                ' ReplayStats layout: 1 games, 2 wins, 3 losses, 4 win percentage, 5 division
                ' position, 6 teams in the division, 7 games behind.
                .ReplayStats(2) = glStandingsDB(t).W
                .ReplayStats(3) = glStandingsDB(t).l
                .ReplayStats(1) = glStandingsDB(t).l + glStandingsDB(t).W
                .ReplayStats(4) = .ReplayStats(2) / .ReplayStats(1)

                .ReplayStats(5) = glStandingsDB(t).DivPos
                ' Counts every team sharing the division, including this team.
                For i = 1 To glTeamsDB.Count - 1
                    If glTeamsDB(i).Div = glTeamsDB(t).Div Then .ReplayStats(6) += 1
                Next
                .ReplayStats(7) = glStandingsDB(t).GB

                'Calculate stats
                .ReplayStats(8) = glTStatsB(t).Data(5, 0, 0)
                .ReplayStats(9) = glTStatsP(t).Data(13, 0, 0)

                Dim iAge As Integer = 0, iAgeP As Integer = 0
                For p = 1 To glBattersDB.Count - 1
                    If glBattersDB(p).Team = t Then
                        ' A positive fIsPitcherEnc result is summed into the pitcher total and
                        ' counted in index 13. Any other player adds his Age to the batter total
                        ' and is counted in index 12.
                        Dim iP As Integer = fIsPitcherEnc(p)
                        If iP > 0 Then
                            iAgeP += iP
                            .ReplayStats(13) += 1
                        Else
                            iAge += glBattersDB(p).Age
                            .ReplayStats(12) += 1
                        End If

                    End If
                Next
                ' Index 10 is the average batter age; index 11 is the pitcher sum divided by the
                ' pitcher count.
                .ReplayStats(10) = iAge / .ReplayStats(12)
                .ReplayStats(11) = iAgeP / .ReplayStats(13)


                'Managers
                If glTeamsDB(t).ManagerOverride <> "" Then
                    ' An override produces a single record carrying slot 1's replay games, with
                    ' real wins and losses set to 0.
                    .Manager.Add(New c_EncManagerRecord)
                    .Manager(0).Name = glTeamsDB(t).ManagerOverride
                    .Manager(0).ReplayW = iMgrPOY(t, 1, 1)
                    .Manager(0).ReplayL = iMgrPOY(t, 1, 2)

                    .Manager(0).RealW = 0
                    .Manager(0).RealL = 0
                Else
                    ' Slot m is written to Manager(m - 1), so the positions line up only while the
                    ' filled slots start at 1 with no gaps.
                    For m = 1 To 3
                        If glTeamsDB(t).Manager(m) <> "" Then
                            .Manager.Add(New c_EncManagerRecord)
                            .Manager(m - 1).Name = glTeamsDB(t).Manager(m)
                            .Manager(m - 1).ReplayW = iMgrPOY(t, m, 1)
                            .Manager(m - 1).ReplayL = iMgrPOY(t, m, 2)

                            .Manager(m - 1).RealW = glTeamsDB(t).ManagerW(m)
                            .Manager(m - 1).RealL = glTeamsDB(t).ManagerL(m)
                        End If
                    Next
                End If

                'Real Stats
                .RealStats(2) = glTeamsDB(t).W
                .RealStats(3) = glTeamsDB(t).l
                .RealStats(1) = glTeamsDB(t).l + glTeamsDB(t).W
                .RealStats(4) = .RealStats(2) / .RealStats(1)
                ' The real division finish comes from the leading characters of DivString: a "10"
                ' prefix gives 10, otherwise the first character's Val.
                If Left(glTeamsDB(t).DivString, 2) = "10" Then
                    .RealStats(5) = 10
                Else
                    .RealStats(5) = Val(Left(glTeamsDB(t).DivString, 1))
                End If
                ' A pennant is credited when the replay division position is 1.
                If .ReplayStats(5) = 1 Then
                    glEncFranchise(glEncTeams(iEncT).Franchise).Pennants += 1
                End If
                .RealStats(6) = .ReplayStats(6)

                .RealStats(8) = glTeamsDB(t).Real_B(3)
                .RealStats(9) = glTeamsDB(t).Real_P(20)

                ' YearLog(0) holds the franchise's cumulative line and must already exist. Indices
                ' 1 to 9 are summed, positions and games behind included. The percentages are
                ' recomputed on every pass, so the final values reflect the full totals.
                For p = 1 To 9
                    'Add to Franchise Record
                    glEncFranchise(glEncTeams(iEncT).Franchise).YearLog(0).ReplayStats(p) += .ReplayStats(p)
                    glEncFranchise(glEncTeams(iEncT).Franchise).YearLog(0).RealStats(p) += .RealStats(p)

                    With glEncFranchise(glEncTeams(iEncT).Franchise).YearLog(0)
                        .RealStats(4) = .RealStats(2) / .RealStats(1)
                        .ReplayStats(4) = .ReplayStats(2) / .ReplayStats(1)
                    End With
                Next p

                'Add to manager stats
                For m = 0 To .Manager.Count - 1
                    ' Each manager record is added to all four manager scopes. Its replay and real
                    ' division positions are passed along for best, worst and average finish.
                    AddManager(.Manager(m).Name, .Manager(m).ReplayW, .Manager(m).ReplayL, iEncT, iYear, .ReplayStats(5), .Manager(m).RealW, .Manager(m).RealL, .RealStats(5))
                Next
            End With
            ' The entry is appended only after it is filled. PlayoffTeamSummary later finds it by
            ' Year to add the postseason label.
            glEncFranchise(glEncTeams(iEncT).Franchise).YearLog.Add(sYear)
        Next
    End Sub
    ''' <summary>
    ''' Adds one season of standings to the franchise's all-time Record. YearStat holds replay
    ''' totals and RealStat holds the real-season equivalents, in the same index layout.
    ''' </summary>
    Sub AddFranchiseRecord(ByVal iT As Integer, ByVal iYear As Integer)

        Dim iEncT As Integer = mTeamID(iT)
        With glEncFranchise(glEncTeams(iEncT).Franchise).Record
            .Years += 1
            If iYear > .EndYear Then .EndYear = iYear
            If iYear < .StartY Or .StartY = 0 Then .StartY = iYear

            .YearStat(1) += glStandingsDB(iT).W
            .YearStat(2) += glStandingsDB(iT).l

            .YearStat(0) = .YearStat(1) + .YearStat(2)
            .YearStat(3) = .YearStat(1) / .YearStat(0)
            ' Index 4 is wins minus half the games. A 90-72 season gives 90 - 162/2 = 9.
            .YearStat(4) = .YearStat(1) - .YearStat(0) / 2

            ' Index 5 keeps the best (lowest) division position and 6 the worst. 14 sums positions
            ' so that 7 can average them over Years; 13 counts first-place finishes.
            If glStandingsDB(iT).DivPos < .YearStat(5) Or .YearStat(5) = 0 Then .YearStat(5) = glStandingsDB(iT).DivPos
            If glStandingsDB(iT).DivPos > .YearStat(6) Then .YearStat(6) = glStandingsDB(iT).DivPos
            .YearStat(14) += glStandingsDB(iT).DivPos
            .YearStat(7) = .YearStat(14) / .Years
            If glStandingsDB(iT).DivPos = 1 Then .YearStat(13) += 1


            'Real Stats
            .RealStat(1) += glTeamsDB(iT).W
            .RealStat(2) += glTeamsDB(iT).l

            .RealStat(0) = .RealStat(1) + .RealStat(2)
            .RealStat(3) = .RealStat(1) / .RealStat(0)
            .RealStat(4) = .RealStat(1) - .RealStat(0) / 2

            Dim iR As Integer = 0
            ' The real division finish is parsed the same way as in AddTeamSummary.
            If Left(glTeamsDB(iT).DivString, 2) = "10" Then
                iR = 10
            Else
                iR = Val(Left(glTeamsDB(iT).DivString, 1))
            End If
            If iR < .RealStat(5) Or .RealStat(5) = 0 Then .RealStat(5) = iR
            If iR > .RealStat(6) Then .RealStat(6) = iR
            .RealStat(14) += iR
            .RealStat(7) = .RealStat(14) / .Years
            If iR = 1 Then .RealStat(13) += 1
        End With
    End Sub
    ''' <summary>
    ''' Credits one manager stint to the manager's career, franchise, year and year-plus-team stats
    ''' records, creating the manager and any missing records on the way.
    ''' </summary>
    Sub AddManager(ByVal Name As String, ByVal W As Integer, ByVal L As Integer, ByVal iTeam As Integer, ByVal iYear As Integer, ByVal Pos As Integer, ByVal RW As Integer, ByVal RL As Integer, ByVal RPos As Integer)
        Dim i As Integer = InStr(Name, " ")
        Dim first As String = Trim(Left(Name, i))
        Dim last As String = Trim(Right(Name, Len(Name) - Len(first)))


        'Find manager (or add manager)
        Dim iM As Integer = -1
        For f = 1 To glEncManager.Count - 1
            If glEncManager(f).UID = Name Then iM = f : Exit For
        Next
        If iM = -1 Then
            glEncManager.Add(New c_EncManager)
            iM = glEncManager.Count - 1
            With glEncManager(iM)
                .UID = Name
                .cName = first
                .sName = last
            End With
        End If

        With glEncManager(iM)
            ' Years increases once per call, so it counts stints passed in.
            .Years += 1
            If iYear < .StartY Or .StartY = 0 Then .StartY = iYear
            If iYear > .EndYear Then .EndYear = iYear
        End With

        ' Scope keys match those in PlayoffTeamSummary: career uses all zeros, franchise sets only
        ' Franchise, and the two yearly scopes set Year, the last also Team.
        For s = 1 To 4
            Dim iTeamF As Integer = 0
            Dim iTeamT As Integer = 0
            Dim m As Integer = 0
            Select Case s
                Case 2
                    iTeamT = glEncTeams(iTeam).Franchise
                Case 3
                    m = iYear
                Case 4
                    m = iYear
                    iTeamF = iTeam
            End Select

            Dim iStat As Integer = 0
            For sTeam = 0 To glEncManager(iM).YearStat.Count - 1
                With glEncStatsM(glEncManager(iM).YearStat(sTeam))
                    If .Year = m And .Franchise = iTeamT And .Team = iTeamF Then
                        iStat = glEncManager(iM).YearStat(sTeam)
                        Exit For
                    End If
                End With
            Next
            ' Index 0 is reserved as "not found", so new records always land at Count - 1 of at
            ' least 1. The record index is also stored in the manager's YearStat list for later
            ' lookups.
            If iStat = 0 Then
                glEncStatsM.Add(New c_EncStats)
                iStat = glEncStatsM.Count - 1
                glEncManager(iM).YearStat.Add(iStat)
                With glEncStatsM(iStat)
                    .UID = iM
                    .Year = m
                    .Team = iTeamF
                    .Franchise = iTeamT
                End With
            End If

            With glEncStatsM(iStat)
                'Replay Stats
                .ReplayStats(1) += W
                .ReplayStats(2) += L
                .ReplayStats(0) = .ReplayStats(1) + .ReplayStats(2)
                .ReplayStats(3) = .ReplayStats(1) / (.ReplayStats(1) + .ReplayStats(2))
                .ReplayStats(4) = .ReplayStats(1) - .ReplayStats(0) / 2

                ' Position 0 means "not yet set", so the first stint always fills the best
                ' position.
                If Pos < .ReplayStats(5) Or .ReplayStats(5) = 0 Then .ReplayStats(5) = Pos
                If Pos > .ReplayStats(6) Then .ReplayStats(6) = Pos

                .ReplayStats(14) += Pos
                ' Per-year scopes keep that season's position. The career scope divides the position
                ' sum by the manager's career Years, and the franchise scope by his seasons there.
                If .Year > 0 Then
                    ' When one manager has two stints in the same year, the year scope keeps the
                    ' position from the later call.
                    .ReplayStats(7) = Pos
                Else
                    .ReplayStats(7) = .ReplayStats(14) / fMgrScopeYears(iM, .Franchise, iYear, iTeam)
                End If
                If Pos = 1 Then .ReplayStats(13) += 1

                'Real stats
                .RealStats(1) += RW
                .RealStats(2) += RL
                .RealStats(0) = .RealStats(1) + .RealStats(2)
                .RealStats(3) = .RealStats(1) / (.RealStats(1) + .RealStats(2))
                .RealStats(4) = .RealStats(1) - .RealStats(0) / 2

                If RPos < .RealStats(5) Or .RealStats(5) = 0 Then .RealStats(5) = RPos
                If RPos > .RealStats(6) Then .RealStats(6) = RPos

                .RealStats(14) += RPos
                If .Year > 0 Then
                    .RealStats(7) = RPos
                Else
                    .RealStats(7) = .RealStats(14) / fMgrScopeYears(iM, .Franchise, iYear, iTeam)
                End If
                If RPos = 1 Then .RealStats(13) += 1
            End With

        Next
    End Sub
    ''' <summary>
    ''' Returns the number of seasons to average positions over. Career scope (franchise 0) uses the
    ''' manager's Years, which AddManager has already incremented for the current call. For a
    ''' franchise, it counts the manager's year-plus-team records at that franchise's teams.
    ''' </summary>
    Private Function fMgrScopeYears(ByVal iM As Integer, ByVal iFr As Integer, ByVal iYear As Integer, ByVal iTeam As Integer) As Integer
        If iFr = 0 Then Return glEncManager(iM).Years
        Dim iCount As Integer = 0
        Dim bCurrent As Boolean = False
        For x = 0 To glEncManager(iM).YearStat.Count - 1
            With glEncStatsM(glEncManager(iM).YearStat(x))
                If .Year > 0 And .Team > 0 Then
                    If glEncTeams(.Team).Franchise = iFr Then
                        iCount += 1
                        ' bCurrent marks that the current season's year-plus-team record already
                        ' exists and is already counted.
                        If .Year = iYear And .Team = iTeam Then bCurrent = True
                    End If
                End If
            End With
        Next
        ' The franchise scope is handled before the year-plus-team record is created, so the
        ' current season is usually missing from the count. Example: with two earlier seasons at
        ' the franchise, the count is 2 and becomes 3.
        If Not bCurrent Then iCount += 1
        Return iCount
    End Function
#End Region

End Module
