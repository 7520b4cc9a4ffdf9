' Builds the encyclopedia's franchise records and team-total statistics from the current season's
' team data. GetFranchiseID maps a team name to an entry in glEncFranchise, creating the entry or
' adding a name to it when needed. ClearDownEncyclopedia empties every encyclopedia list and
' leaves one blank entry at index 0, which the other routines treat as "none". AddTeamBatting and
' AddTeamPitching loop over the season's teams. For each team they add its figures to a running
' regular-season or playoff row for the franchise and to a new per-season row, then call
' EncBatTTotals or EncPitchTTotals to recompute the rate slots from the updated counts.
Partial Module Enc_Create

    ''' <summary>
    ''' Returns the glEncFranchise index for team name NewN. It first scans glEncFranchiseList for
    ''' rows whose RName equals NewN to get the franchise's full and short names, then finds the
    ''' franchise by full name, or appends a new franchise when none matches.
    ''' </summary>
    Public Function GetFranchiseID(ByVal iT As Integer, ByVal iYear As Integer, ByVal NewN As String) As Integer
        'iT = teams index number
        Dim i As Integer = -1
        Dim j As Integer = -1
        Dim k As Integer
        Dim f As c_EncFranchiseList
        Dim bFound As Boolean
        Dim iC As Integer

        ' j ends up holding the last matching row, so a later list row overrides an earlier one. A
        ' row matches when both years are zero, or when its range covers glTeamsDB(iT).Year (not
        ' iYear); a zero start or end leaves that side open. For example, StartY 1950 and EndY
        ' 1960 match a 1955 team but not a 1961 one.
        For k = 0 To glEncFranchiseList.Count - 1
            iC = 0
            f = glEncFranchiseList.Item(k)
            If NewN = f.RName Then

                '1. Franchise with no start year or end year listed override all other other franchises with time lines
                'NewN matches 'Name'
                bFound = False
                ' iC is reset to 0 at the top of every row, so this branch is taken whenever both
                ' years are zero.
                If f.StartY = 0 And f.EndY = 0 And iC = 0 Then
                    iC = 1
                    bFound = True
                ElseIf (f.StartY = 0 Or f.StartY <= m_Def_Globals.glTeamsDB(iT).Year) And
                    (f.EndY = 0 Or f.EndY >= m_Def_Globals.glTeamsDB(iT).Year) Then
                    iC = 2
                    bFound = True
                End If
                If bFound Then j = k
            End If
            f = Nothing
        Next

        ' With no matching list row, the franchise full name is NewN itself and the short name
        ' comes from the team record.
        Dim FName As String = NewN
        Dim FsName As String = m_Def_Globals.glTeamsDB(iT).sName
        Dim BC As Long = m_Def_Globals.glTeamsDB(iT).BackColour(0)
        Dim HC As Long = m_Def_Globals.glTeamsDB(iT).HighColour(0)

        If j > -1 Then
            With glEncFranchiseList.Item(j)
                FName = .FName
                FsName = .FsName
            End With
        End If

        ' The search starts at 1 because index 0 is the blank placeholder added by
        ' ClearDownEncyclopedia. Matching is on FullName, so different team names that map to the
        ' same full name share one franchise.
        For i = 1 To glEncFranchise.Count - 1
            If FName = glEncFranchise.Item(i).FullName Then
                bFound = False
                ' j is reused here as the TeamData index; the list row index found above is no
                ' longer needed.
                For j = 0 To glEncFranchise.Item(i).TeamData.Count - 1
                    If NewN = glEncFranchise.Item(i).TeamData.Item(j).Name Then
                        bFound = True
                        ' The stored year for a name only moves forward. If a name is seen for
                        ' 1970 and then for 1965, it keeps 1970.
                        If iYear > glEncFranchise.Item(i).TeamData.Item(j).Year Then
                            'May need a list of franchise names and the year they change
                            'Then place in team struct the name and year that name started
                            glEncFranchise.Item(i).TeamData.Item(j).Year = iYear
                        End If
                        Exit For
                    End If
                Next
                ' The franchise exists but has not seen this team name, so the name is appended
                ' with the current year.
                If Not bFound Then
                    'Add new team name
                    glEncFranchise.Item(i).TeamData.Add(New EncFranchiseTeam)
                    glEncFranchise.Item(i).TeamData.Item(glEncFranchise.Item(i).TeamData.Count - 1).Year = iYear
                    glEncFranchise.Item(i).TeamData.Item(glEncFranchise.Item(i).TeamData.Count - 1).Name = NewN
                End If
                GetFranchiseID = i
                Exit Function
            End If
        Next

        ' A new franchise takes FName as both Name and FullName, starts with one blank YearLog
        ' entry and records NewN as its first team name.
        glEncFranchise.Add(New c_EncFranchise)
        With glEncFranchise.Item(glEncFranchise.Count - 1)
            .FullName = FName
            .Name = FName
            .sName = FsName
            .BColour = m_Def_Globals.glTeamsDB(iT).BackColour(0)
            .HColour = m_Def_Globals.glTeamsDB(iT).HighColour(0)
            .RealBColor = BC
            .RealHColor = HC
            .YearLog.Add(New c_EncYearLog)
            .TeamData.Add(New EncFranchiseTeam)
            .TeamData.Item(0).Year = iYear
            .TeamData.Item(0).Name = NewN
        End With

        GetFranchiseID = glEncFranchise.Count - 1
    End Function

    ''' <summary>
    ''' Replaces the encyclopedia object, empties every list and puts one blank entry at index 0 of
    ''' each. The Add routines read a stored stat index of 0 as "no row yet", and GetFranchiseID
    ''' searches from 1, so this must run before them.
    ''' </summary>
    Public Sub ClearDownEncyclopedia()

        glEncyclopedia = New c_Encyclopedia

        glEncFranchise.Clear()
        glEncFranchise.Add(New c_EncFranchise)
        glEncTeams.Clear()
        glEncTeams.Add(New c_EncTeams)
        glEncParks.Clear()
        glEncParks.Add(New c_EncPark)
        glEncGames.Clear()
        glEncGames.Add(New c_EncGame)
        glEncHighlights.Clear()
        glEncHighlights.Add(New c_EncHighlights)
        glEncHitStreaks.Clear()
        glEncHitStreaks.Add(New c_EncHitStreak)

        glEncManager.Clear()
        glEncManager.Add(New c_EncManager)
        glEncStatsM.Clear()
        glEncStatsM.Add(New c_EncStats)
        glEncAwards.Clear()
        glEncAwards.Add(New c_encAwards)
        glEncUID.Clear()
        glEncUID.Add(New c_EncUID)
        glEncStatsP_B.Clear()
        glEncStatsPT_B.Clear()
        glEncStatsPY_B.Clear()
        glEncStatsP_B.Add(New c_EncStats)
        glEncStatsPT_B.Add(New c_EncStats)
        glEncStatsPY_B.Add(New c_EncStats)
        glEncStatsP_P.Clear()
        glEncStatsPT_P.Clear()
        glEncStatsPY_P.Clear()
        glEncStatsP_P.Add(New c_EncStats)
        glEncStatsPT_P.Add(New c_EncStats)
        glEncStatsPY_P.Add(New c_EncStats)
        glEncStatsP_F.Clear()
        glEncStatsPT_F.Clear()
        glEncStatsPY_F.Clear()
        glEncStatsP_F.Add(New c_EncStats)
        glEncStatsPT_F.Add(New c_EncStats)
        glEncStatsPY_F.Add(New c_EncStats)
        glEncStatsT_B.Clear()
        glEncStatsT_B.Add(New c_EncStats)
        glEncStatsT_P.Clear()
        glEncStatsT_P.Add(New c_EncStats)

    End Sub

    ''' <summary>
    ''' For every team this season, adds pitching and fielding figures to the franchise's running
    ''' total row in glEncStatsT_P and to a fresh per-season row. Both replay results and real
    ''' results are kept side by side.
    ''' </summary>
    Public Sub AddTeamPitching(ByVal iYear As Integer)

        Dim iT As Integer
        Dim [iF] As Integer
        Dim ET As Integer
        Dim j As Integer
        Dim PC As c_EncStats
        Dim r As Integer

        ' Teams start at index 1. mTeamID maps the team to its glEncTeams index, whose Franchise
        ' must already be set.
        For iT = 1 To m_Def_Globals.glTeamsDB.Count - 1
            ET = mTeamID(iT)
            [iF] = glEncTeams.Item(ET).Franchise

            ' Each franchise keeps separate running rows for regular season and playoffs, chosen
            ' by glEncyclopedia.Playoff. A value of 0 means the row has not been created.
            r = glEncFranchise.Item([iF]).PitchStatR
            If glEncyclopedia.Playoff Then r = glEncFranchise.Item([iF]).PitchStatP

            ' The new row's index is stored back on the franchise so that later seasons add into
            ' the same row.
            If r = 0 Then
                glEncStatsT_P.Add(New c_EncStats)
                With glEncStatsT_P.Item(glEncStatsT_P.Count - 1)
                    If glEncyclopedia.Playoff Then
                        glEncFranchise.Item([iF]).PitchStatP = glEncStatsT_P.Count - 1
                    Else
                        glEncFranchise.Item([iF]).PitchStatR = glEncStatsT_P.Count - 1
                    End If
                    r = glEncStatsT_P.Count - 1
                    .Franchise = [iF]
                    .Team = ET
                    .bPlayoff = glEncyclopedia.Playoff
                End With
            End If
            With glEncStatsT_P.Item(r)
                'No games in Team batting stats.
                .ReplayStats(0) += m_Def_Globals.glStandingsDB(iT).W
                .ReplayStats(1) += m_Def_Globals.glStandingsDB(iT).l
                ' Slot 29 sums division positions and slot 28 counts seasons added.
                ' EncPitchTTotals divides them for an average: finishing 1st then 3rd gives 4 / 2
                ' = 2.
                .ReplayStats(29) += m_Def_Globals.glStandingsDB(iT).DivPos
                ' Games are taken as wins plus losses and recomputed from the running totals, not
                ' accumulated.
                .ReplayStats(5) = .ReplayStats(0) + .ReplayStats(1)
                .ReplayStats(28) += 1
                ' Each slot takes a two-character source index from the string, using pair number
                ' j - 5 starting at position 1 + (j - 5) * 2. j = 6 reads the second pair, so the
                ' first pair is not read in this loop.
                For j = 6 To 15
                    .ReplayStats(j) += m_Def_Globals.glTStatsP(iT).Data(Val(Mid("0508091011121314151618", 1 + (j - 5) * 2, 2)), 0, 0)
                Next
                .ReplayStats(19) += m_Def_Globals.glTStatsF(iT).Data(7, 0, 0)
                .ReplayStats(20) += m_Def_Globals.glTStatsF(iT).Data(8, 0, 0)
                .ReplayStats(24) += m_Def_Globals.glTStatsF(iT).Data(5, 0, 0) + m_Def_Globals.glTStatsF(iT).Data(6, 0, 0)
                .RealStats(0) += m_Def_Globals.glTeamsDB(iT).W
                .RealStats(1) += m_Def_Globals.glTeamsDB(iT).l
                .RealStats(5) = .RealStats(0) + .RealStats(1)
                ' DivString's first character gives the position, except when it starts with "10".
                ' In that case a one-character read would give 1, so 10 is added instead.
                If Left(m_Def_Globals.glTeamsDB(iT).DivString, 2) = "10" Then
                    .RealStats(29) += 10
                Else
                    .RealStats(29) += Val(Left(m_Def_Globals.glTeamsDB(iT).DivString, 1))
                End If
                .RealStats(28) += 1
                For j = 6 To 15
                    .RealStats(j) += m_Def_Globals.glTeamsDB(iT).Real_P(Val(Mid("0305060708092010111213", 1 + (j - 5) * 2, 2)))
                Next
                .RealStats(19) += m_Def_Globals.glTeamsDB(iT).Real_F(5, 0)
                .RealStats(20) += m_Def_Globals.glTeamsDB(iT).Real_F(6, 0)
                .RealStats(24) += m_Def_Globals.glTeamsDB(iT).Real_F(3, 0) + m_Def_Globals.glTeamsDB(iT).Real_F(4, 0)
            End With
            ' Rates are recomputed from the summed counts, so a multi-season ratio comes from
            ' total figures rather than an average of season ratios.
            EncPitchTTotals(glEncStatsT_P.Item(r).ReplayStats)
            EncPitchTTotals(glEncStatsT_P.Item(r).RealStats)

            ' A per-season row is always appended. Its index goes into the franchise's
            ' TeamStatPNew list, and only this row carries a Year.
            glEncStatsT_P.Add(New c_EncStats)
            With glEncStatsT_P.Item(glEncStatsT_P.Count - 1)
                glEncFranchise.Item([iF]).TeamStatPNew.Add(glEncStatsT_P.Count - 1)
                .Franchise = [iF]
                .Team = ET
                .Year = iYear
                r = glEncStatsT_P.Count - 1
                .bPlayoff = glEncyclopedia.Playoff
            End With
            ' PC refers to the same object as glEncStatsT_P.Item(r), so changes through PC land in
            ' the stored row.
            PC = glEncStatsT_P.Item(r)
            With PC
                'No games in Team batting stats.
                .ReplayStats(0) += m_Def_Globals.glStandingsDB(iT).W
                .ReplayStats(1) += m_Def_Globals.glStandingsDB(iT).l
                .ReplayStats(29) += m_Def_Globals.glStandingsDB(iT).DivPos
                .ReplayStats(28) += 1
                ' Here the loop starts at 5, so slot 5 takes the string's first pair instead of
                ' wins plus losses. The same holds for RealStats(5) below.
                For j = 5 To 15
                    .ReplayStats(j) += m_Def_Globals.glTStatsP(iT).Data(Val(Mid("0508091011121314151618", 1 + (j - 5) * 2, 2)), 0, 0)
                Next
                .ReplayStats(19) += m_Def_Globals.glTStatsF(iT).Data(7, 0, 0)
                .ReplayStats(20) += m_Def_Globals.glTStatsF(iT).Data(8, 0, 0)
                .ReplayStats(24) += m_Def_Globals.glTStatsF(iT).Data(5, 0, 0) + m_Def_Globals.glTStatsF(iT).Data(6, 0, 0)
                .RealStats(0) += m_Def_Globals.glTeamsDB(iT).W
                .RealStats(1) += m_Def_Globals.glTeamsDB(iT).l
                If Left(m_Def_Globals.glTeamsDB(iT).DivString, 2) = "10" Then
                    .RealStats(29) += 10
                Else
                    .RealStats(29) += Val(Left(m_Def_Globals.glTeamsDB(iT).DivString, 1))
                End If
                .RealStats(28) += 1
                For j = 5 To 15
                    .RealStats(j) += m_Def_Globals.glTeamsDB(iT).Real_P(Val(Mid("0305060708092010111213", 1 + (j - 5) * 2, 2)))
                Next
                .RealStats(19) += m_Def_Globals.glTeamsDB(iT).Real_F(5, 0)
                .RealStats(20) += m_Def_Globals.glTeamsDB(iT).Real_F(6, 0)
                .RealStats(24) += m_Def_Globals.glTeamsDB(iT).Real_F(3, 0) + m_Def_Globals.glTeamsDB(iT).Real_F(4, 0)
            End With
            EncPitchTTotals(glEncStatsT_P.Item(r).ReplayStats)
            EncPitchTTotals(glEncStatsT_P.Item(r).RealStats)
        Next

    End Sub

    ''' <summary>
    ''' Batting counterpart of AddTeamPitching: it fills glEncStatsT_B, a running regular or playoff
    ''' row per franchise plus a new per-season row, and records that row in TeamStatBNew.
    ''' </summary>
    Public Sub AddTeamBatting(ByVal iYear As Integer)

        Dim iT As Integer
        Dim [iF] As Integer
        Dim ET As Integer
        Dim RC As Integer
        Dim r As Integer

        For iT = 1 To m_Def_Globals.glTeamsDB.Count - 1
            ET = mTeamID(iT)

            [iF] = glEncTeams.Item(ET).Franchise
            r = glEncFranchise.Item([iF]).BatStatR
            If glEncyclopedia.Playoff Then r = glEncFranchise.Item([iF]).BatStatP
            If r = 0 Then
                glEncStatsT_B.Add(New c_EncStats)
                With glEncStatsT_B.Item(glEncStatsT_B.Count - 1)
                    If glEncyclopedia.Playoff Then
                        glEncFranchise.Item([iF]).BatStatP = glEncStatsT_B.Count - 1
                    Else
                        glEncFranchise.Item([iF]).BatStatR = glEncStatsT_B.Count - 1
                    End If
                    r = glEncStatsT_B.Count - 1
                    .Franchise = [iF]
                    .Team = ET
                    .bPlayoff = glEncyclopedia.Playoff
                End With
            End If
            With glEncStatsT_B.Item(r)
                'No games in Team batting stats.
                .ReplayStats(0) += m_Def_Globals.glStandingsDB(iT).W
                .ReplayStats(1) += m_Def_Globals.glStandingsDB(iT).l
                .ReplayStats(29) += m_Def_Globals.glStandingsDB(iT).DivPos
                .ReplayStats(28) += 1
                ' Slot 4 is wins plus losses and serves as games for runs per game in
                ' EncBatTTotals.
                .ReplayStats(4) = .ReplayStats(0) + .ReplayStats(1)
                ' The source index for slot RC is pair number RC - 4 of the string, so RC = 5
                ' reads the second pair.
                For RC = 5 To 16
                    .ReplayStats(RC) += m_Def_Globals.glTStatsB(iT).Data(Val(Mid("03250405060708091011121314", 1 + (RC - 4) * 2, 2)), 0, 0)
                Next
                .ReplayStats(21) += m_Def_Globals.glTStatsF(iT).Data(7, 0, 0)
                .ReplayStats(22) += m_Def_Globals.glTStatsF(iT).Data(8, 0, 0)
                .ReplayStats(24) += m_Def_Globals.glTStatsF(iT).Data(5, 0, 0) + m_Def_Globals.glTStatsF(iT).Data(6, 0, 0)
                ' Slots 25, 26 and 27 feed the on-base and slugging formulas in EncBatTTotals.
                .ReplayStats(25) += m_Def_Globals.glTStatsB(iT).Data(22, 0, 0)
                .ReplayStats(26) += m_Def_Globals.glTStatsB(iT).Data(20, 0, 0)
                .ReplayStats(27) += m_Def_Globals.glTStatsB(iT).Data(18, 0, 0)
                .RealStats(0) += m_Def_Globals.glTeamsDB(iT).W
                .RealStats(1) += m_Def_Globals.glTeamsDB(iT).l
                .RealStats(4) = .RealStats(0) + .RealStats(1)
                If Left(m_Def_Globals.glTeamsDB(iT).DivString, 2) = "10" Then
                    .RealStats(29) += 10
                Else
                    .RealStats(29) += Val(Left(m_Def_Globals.glTeamsDB(iT).DivString, 1))
                End If
                .RealStats(28) += 1
                For RC = 5 To 16
                    .RealStats(RC) += m_Def_Globals.glTeamsDB(iT).Real_B(Val(Mid("01180203040506070809101112", 1 + (RC - 4) * 2, 2)))
                Next
                .RealStats(21) += m_Def_Globals.glTeamsDB(iT).Real_F(5, 0)
                .RealStats(22) += m_Def_Globals.glTeamsDB(iT).Real_F(6, 0)
                .RealStats(24) += m_Def_Globals.glTeamsDB(iT).Real_F(3, 0) + m_Def_Globals.glTeamsDB(iT).Real_F(4, 0)
                .RealStats(25) += m_Def_Globals.glTeamsDB(iT).Real_B(14)
                .RealStats(26) += m_Def_Globals.glTeamsDB(iT).Real_B(16)
                .RealStats(27) += m_Def_Globals.glTeamsDB(iT).Real_B(22)
            End With
            EncBatTTotals(glEncStatsT_B.Item(r).ReplayStats)
            EncBatTTotals(glEncStatsT_B.Item(r).RealStats)

            ' The per-season row is always new and carries the season year; its index is appended
            ' to TeamStatBNew.
            glEncStatsT_B.Add(New c_EncStats)
            With glEncStatsT_B.Item(glEncStatsT_B.Count - 1)
                glEncFranchise.Item([iF]).TeamStatBNew.Add(glEncStatsT_B.Count - 1)
                .Franchise = [iF]
                .Team = ET
                .Year = iYear
                .bPlayoff = glEncyclopedia.Playoff
            End With
            r = glEncStatsT_B.Count - 1
            With glEncStatsT_B.Item(r)
                'No games in Team batting stats.
                .ReplayStats(0) += m_Def_Globals.glStandingsDB(iT).W
                .ReplayStats(1) += m_Def_Globals.glStandingsDB(iT).l
                .ReplayStats(29) += m_Def_Globals.glStandingsDB(iT).DivPos
                .ReplayStats(28) += 1
                ' Starting at 4 means slot 4 takes the string's first pair instead of wins plus
                ' losses. RealStats follows the same pattern below.
                For RC = 4 To 16
                    .ReplayStats(RC) += m_Def_Globals.glTStatsB(iT).Data(Val(Mid("03250405060708091011121314", 1 + (RC - 4) * 2, 2)), 0, 0)
                Next
                .ReplayStats(21) += m_Def_Globals.glTStatsF(iT).Data(7, 0, 0)
                .ReplayStats(22) += m_Def_Globals.glTStatsF(iT).Data(8, 0, 0)
                .ReplayStats(24) += m_Def_Globals.glTStatsF(iT).Data(5, 0, 0) + m_Def_Globals.glTStatsF(iT).Data(6, 0, 0)
                .ReplayStats(25) += m_Def_Globals.glTStatsB(iT).Data(22, 0, 0)
                .ReplayStats(26) += m_Def_Globals.glTStatsB(iT).Data(20, 0, 0)
                .ReplayStats(27) += m_Def_Globals.glTStatsB(iT).Data(18, 0, 0)
                .RealStats(0) += m_Def_Globals.glTeamsDB(iT).W
                .RealStats(1) += m_Def_Globals.glTeamsDB(iT).l
                If Left(m_Def_Globals.glTeamsDB(iT).DivString, 2) = "10" Then
                    .RealStats(29) += 10
                Else
                    .RealStats(29) += Val(Left(m_Def_Globals.glTeamsDB(iT).DivString, 1))
                End If
                .RealStats(28) += 1
                For RC = 4 To 16
                    .RealStats(RC) += m_Def_Globals.glTeamsDB(iT).Real_B(Val(Mid("01180203040506070809101112", 1 + (RC - 4) * 2, 2)))
                Next
                .RealStats(21) += m_Def_Globals.glTeamsDB(iT).Real_F(5, 0)
                .RealStats(22) += m_Def_Globals.glTeamsDB(iT).Real_F(6, 0)
                .RealStats(24) += m_Def_Globals.glTeamsDB(iT).Real_F(3, 0) + m_Def_Globals.glTeamsDB(iT).Real_F(4, 0)
                .RealStats(25) += m_Def_Globals.glTeamsDB(iT).Real_B(14)
                .RealStats(26) += m_Def_Globals.glTeamsDB(iT).Real_B(16)
                .RealStats(27) += m_Def_Globals.glTeamsDB(iT).Real_B(22)
            End With
            EncBatTTotals(glEncStatsT_B.Item(r).ReplayStats)
            EncBatTTotals(glEncStatsT_B.Item(r).RealStats)
        Next


    End Sub

    ''' <summary>
    ''' Overwrites the rate slots of a batting stats array from its counting slots. The array passed
    ''' is the row's own array, so the stored row changes.
    ''' </summary>
    Public Sub EncBatTTotals(ByRef Stats() As Single)
        Dim x As Single
        Dim Y As Single
        'AVG
        x = Stats(8)
        Y = Stats(6)
        ' When there are no at-bats the guard skips the division and the slot keeps its earlier
        ' value.
        If Y > 0 Then Stats(17) = x / Y
        'OBP
        x = Stats(8) + Stats(15) + Stats(25) 'H, BB, HB
        Y = Stats(6) + Stats(15) + Stats(25) + Stats(26) 'AB, BB, HB, S
        If Y > 0 Then Stats(18) = x / Y
        'SLG
        x = Stats(27) 'TB
        Y = Stats(6) 'AB
        If Y > 0 Then Stats(19) = x / Y
        'OPS
        Stats(20) = Stats(18) + Stats(19) 'OBP + SLG
        'RPG
        Stats(3) = Stats(7) / Stats(4) 'R, G
        'DIV
        Stats(2) = Stats(29) / Stats(28) 'Pos, TGames
        'DoublePlayPct
        Stats(23) = Stats(24) / (Stats(24) + Stats(21)) 'PO + A /PO + A + E
    End Sub

    ''' <summary>
    ''' Overwrites the pitching rate slots from the counting slots, in place, in the same way as
    ''' EncBatTTotals.
    ''' </summary>
    Public Sub EncPitchTTotals(ByRef Stats() As Single)
        Dim x As Single
        Dim Y As Single
        'ERA
        x = Stats(12) * 9 'ER, IP
        ' Slot 9 is divided by 3 before use, so innings are held in thirds. For example, 27 gives
        ' 9 innings, and 4 earned runs give 36 / 9 = 4.00.
        Y = Stats(9) / 3 'IP
        If Y > 0 Then Stats(4) = x / Y
        'WHIP
        x = Stats(10) + Stats(14) 'H and BB
        Y = Stats(9) / 3 'IP
        If Y > 0 Then Stats(16) = x / Y
        'K9
        x = Stats(15) * 9 'K, IP
        Y = Stats(9) / 3 'IP
        If Y > 0 Then Stats(17) = x / Y
        'BB9
        x = Stats(14) * 9 'BB, IP
        Y = Stats(9) / 3
        If Y > 0 Then Stats(18) = x / Y
        'RPG
        Stats(3) = Stats(11) / Stats(5) 'R, G
        'DIV
        Stats(2) = Stats(29) / Stats(28) 'Pos, TGames
        'DoublePlayPct
        Stats(21) = Stats(24) / (Stats(24) + Stats(19)) 'PO + A /PO + A + E
    End Sub

End Module
