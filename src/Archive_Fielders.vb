''' <summary>
''' Turns one finished game's box-score fielding lines into running fielding totals. ArchiveFielders
''' first has GetGems scan the play-by-play into mGems. Then, for each side, it posts the team row
''' (BatStats index 0) through SaveFieldStats_Team and AddFieldGameStat. Each player row that
''' fielded a position goes through SaveFieldStats (per UID and position) and
''' SaveFieldStats_Team_Player (per UID, team and position). Every update writes both the team's
''' conference column and column 0, then recomputes the rate stats from the new sums with the Calc
''' functions.
''' </summary>
Module Archive_Fielders
    ''' <summary>
    ''' Gem counts indexed by BatStats row, position 0 to 9 and fielding side; refilled on each
    ''' ArchiveFielders call and read by both per-player save methods only on their column-0 pass.
    ''' </summary>
    Dim mGems(,,) As Integer

    Sub ArchiveFielders()

#Region "init"
        ' ReDim without Preserve clears the previous game's counts; the bounds allow BatStats rows
        ' up to 100 and sides 0 to 2, though only sides 0 and 1 are written.
        ReDim mGems(100, 9, 2)
        ' Must run before the save loop below, because the per-player saves add mGems into their
        ' totals.
        GetGems()

#End Region

#Region "loop teams and save field stats"
        Dim sT As Integer
        Dim aExist As Boolean

        For sT = 0 To 1
            ' The team row is posted for all ten positions whether or not each was used, before
            ' any player row.
            SaveFieldStats_Team(sT)

            ' Row 0 is the team line handled above, so players start at row 1.
            For P As Integer = 1 To glGA(glData.RTSGame).Team(sT).BatStats.Count - 1
                For TPos = 0 To 9
                    aExist = False
                    ' A position counts as played if it appears in any of the six PosString slots,
                    ' even with no other fielding numbers.
                    For iCnt = 0 To 5
                        If glGA(glData.RTSGame).Team(sT).BatStats(P).Field.PosString(iCnt) = TPos Then aExist = True
                    Next
                    ' Otherwise the position needs a nonzero assist, played, putout or error
                    ' count; double plays, starts or the catcher-type counts alone don't qualify
                    ' it.
                    If aExist Or glGA(glData.RTSGame).Team(sT).BatStats(P).Field.Assist(TPos) > 0 Or glGA(glData.RTSGame).Team(sT).BatStats(P).Field.Played(TPos) > 0 Or glGA(glData.RTSGame).Team(sT).BatStats(P).Field.PutOut(TPos) > 0 Or glGA(glData.RTSGame).Team(sT).BatStats(P).Field.FError(TPos) > 0 Then
                        SaveFieldStats(sT, P, glGA(glData.RTSGame).Team(sT).BatStats(P).id, TPos)
                        SaveFieldStats_Team_Player(sT, P, glGA(glData.RTSGame).Team(sT).BatStats(P).id, TPos)
                    End If
                Next
            Next
        Next

#End Region

    End Sub
    ''' <summary>
    ''' Adds one player's fielding at one position to the row kept for that player with this team,
    ''' so a player who appears for several teams gets one row per team; sP is the BatStats row and
    ''' sPID the player id used to reach the roster entry and UID.
    ''' </summary>
    Sub SaveFieldStats_Team_Player(ByVal sT As Integer, ByVal sP As Integer, ByVal sPID As Integer, ByVal sPos As Integer)
        Dim FieldID As Integer
        Dim UID As Integer = glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(sPID)).UID
        Dim TeamID As Integer = glGA(glData.RTSGame).Team(sT).id
#Region "is there a record for this team?"
        ' TeamFT and TeamFS are parallel six-slot tables per position: TeamFT holds a team id and
        ' TeamFS the matching glPTStatsF index. A team id of 0 marks a free slot, so slots fill in
        ' order, the first free slot ends the search, and team id 0 can't be stored as a real
        ' team.
        For cnt As Integer = 0 To 5
            If glUIDDB(UID).TeamFT(cnt, sPos) = TeamID Then
                FieldID = glUIDDB(UID).TeamFS(cnt, sPos)
                Exit For
            End If
            If glUIDDB(UID).TeamFT(cnt, sPos) = 0 Then
                glPTStatsF.Add(New Def_Collections.c_Stats2_COL(25, glConfDB.Count - 1))
                ' The appended row is last, so its index is Count - 1; storing it in TeamFS lets
                ' later games for this team reuse the row.
                FieldID = glPTStatsF.Count - 1
                glUIDDB(UID).TeamFT(cnt, sPos) = TeamID
                glUIDDB(UID).TeamFS(cnt, sPos) = FieldID
                Exit For

            End If
        Next

#End Region
        Dim aBStats As c_BatStats = glGA(glData.RTSGame).Team(sT).BatStats(sP)
        Dim ConfID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Conf
        ' Two passes: first the team's conference column, then column 0, so column 0 gathers every
        ' conference; e.g. a team in conference 3 adds its putouts to Data(PO, 3) and again to
        ' Data(PO, 0).
        For cnt As Integer = 0 To 1
            If cnt = 1 Then ConfID = 0
            ' An index past the end of the list is skipped rather than raising.
            If FieldID <= glPTStatsF.Count - 1 Then


                With glPTStatsF(FieldID)


#Region "update catch stats"
                    ' Gems go only into column 0, so conference columns never carry them.
                    If ConfID = 0 Then .Data(Def_Collections.Stats2_Field.Gems, ConfID) += mGems(sP, sPos, sT)
                    .Data(Def_Collections.Stats2_Field.UID, ConfID) = UID
                    .Data(Def_Collections.Stats2_Field.TeamID, ConfID) = TeamID
                    .Data(Def_Collections.Stats2_Field.Pos, ConfID) = sPos
                    ' Chances counts calls, one per game in which this position qualified, and is
                    ' the divisor for TCg and RFg.
                    .Data(Def_Collections.Stats2_Field.Chances, ConfID) += 1
                    .Data(Def_Collections.Stats2_Field.PO, ConfID) += aBStats.Field.PutOut(sPos)
                    .Data(Def_Collections.Stats2_Field.Assist, ConfID) += aBStats.Field.Assist(sPos)
                    .Data(Def_Collections.Stats2_Field.E, ConfID) += aBStats.Field.FError(sPos)
                    .Data(Def_Collections.Stats2_Field.DP, ConfID) += aBStats.Field.DP(sPos)
                    .Data(Def_Collections.Stats2_Field.Start, ConfID) += aBStats.Field.Start(sPos)
                    ' Played is divided by 3 and truncated with Int before adding, e.g. Played 26
                    ' gives 8.67 and then 8, while PosInnings below keeps the full 26 that the
                    ' two-index CalcRF9 reads.
                    .Data(Def_Collections.Stats2_Field.GameFielded, ConfID) += Int((aBStats.Field.Played(sPos) / 3))
                    .Data(Def_Collections.Stats2_Field.PosInnings, ConfID) += aBStats.Field.Played(sPos)
                    ' Positions 0 and 2 take PB, sB and CS; position 1 takes sB, CS and Field.PO
                    ' into K; position 0 also takes Field.PO into K. These are whole-game values,
                    ' so they are added again at each such position the player qualified at.
                    If sPos = 0 Or sPos = 2 Then
                        .Data(Def_Collections.Stats2_Field.BB, ConfID) += aBStats.Field.PB
                        .Data(Def_Collections.Stats2_Field.STL, ConfID) += aBStats.Field.sB
                        .Data(Def_Collections.Stats2_Field.CS, ConfID) += aBStats.Field.CS
                    End If
                    If sPos = 1 Then
                        .Data(Def_Collections.Stats2_Field.STL, ConfID) += aBStats.Field.sB
                        .Data(Def_Collections.Stats2_Field.CS, ConfID) += aBStats.Field.CS
                        .Data(Def_Collections.Stats2_Field.K, ConfID) += aBStats.Field.PO
                    End If
                    If sPos = 0 Then .Data(Def_Collections.Stats2_Field.K, ConfID) += aBStats.Field.PO
                    ' Con is this game's putouts plus assists plus errors at the position, the
                    ' numerator of TCg.
                    .Data(Def_Collections.Stats2_Field.Con, ConfID) += (aBStats.Field.PutOut(sPos) + aBStats.Field.Assist(sPos) + aBStats.Field.FError(sPos))
                    ' Rates are recomputed from the sums only after all adds above, so they
                    ' reflect this game; moving them earlier would leave them one game behind.
                    .Data(Def_Collections.Stats2_Field.FPct, ConfID) = CalcFP(glPTStatsF(FieldID), ConfID)
                    .Data(Def_Collections.Stats2_Field.RFg, ConfID) = CalcRFg(glPTStatsF(FieldID), ConfID)
                    .Data(Def_Collections.Stats2_Field.RF9, ConfID) = CalcRF9(glPTStatsF(FieldID), ConfID)
                    .Data(Def_Collections.Stats2_Field.TCg, ConfID) = CalcTCg(glPTStatsF(FieldID), ConfID)


#End Region


                End With
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same update as SaveFieldStats_Team_Player, but into one glPStatsF row per UID and position
    ''' across all teams, and it stores no TeamID.
    ''' </summary>
    Sub SaveFieldStats(ByVal sT As Integer, ByVal sP As Integer, ByVal sPID As Integer, ByVal sPos As Integer)
        Dim UID As Integer = glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(sPID)).UID
        Dim FieldID As Integer = glUIDDB(UID).FieldID(sPos)


#Region "is there no record for this UID?"
        ' A stored index of 0 means no row yet, so a new row is appended and its index is kept for
        ' this UID and position.
        If FieldID = 0 Then
            glPStatsF.Add(New Def_Collections.c_Stats2_COL(25, glConfDB.Count - 1))
            FieldID = glPStatsF.Count - 1
            glUIDDB(UID).FieldID(sPos) = FieldID
        End If

#End Region
        Dim aBStats As c_BatStats = glGA(glData.RTSGame).Team(sT).BatStats(sP)
        Dim ConfID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Conf
        If FieldID <= glPStatsF.Count - 1 Then
            With glPStatsF(FieldID)


                ' Conference column first, then column 0; ConfID is overwritten on the second
                ' pass, so this order must stay.
                For cnt As Integer = 0 To 1
                    If cnt = 1 Then ConfID = 0
#Region "update catch stats"
                    If ConfID = 0 Then .Data(Def_Collections.Stats2_Field.Gems, ConfID) += mGems(sP, sPos, sT)
                    .Data(Def_Collections.Stats2_Field.UID, ConfID) = UID
                    .Data(Def_Collections.Stats2_Field.Pos, ConfID) = sPos
                    .Data(Def_Collections.Stats2_Field.Chances, ConfID) += 1
                    .Data(Def_Collections.Stats2_Field.PO, ConfID) += aBStats.Field.PutOut(sPos)
                    .Data(Def_Collections.Stats2_Field.Assist, ConfID) += aBStats.Field.Assist(sPos)
                    .Data(Def_Collections.Stats2_Field.E, ConfID) += aBStats.Field.FError(sPos)
                    .Data(Def_Collections.Stats2_Field.DP, ConfID) += aBStats.Field.DP(sPos)
                    .Data(Def_Collections.Stats2_Field.Start, ConfID) += aBStats.Field.Start(sPos)
                    .Data(Def_Collections.Stats2_Field.GameFielded, ConfID) += Int((aBStats.Field.Played(sPos) / 3))
                    .Data(Def_Collections.Stats2_Field.PosInnings, ConfID) += aBStats.Field.Played(sPos)
                    If sPos = 0 Or sPos = 2 Then
                        .Data(Def_Collections.Stats2_Field.BB, ConfID) += aBStats.Field.PB
                        .Data(Def_Collections.Stats2_Field.STL, ConfID) += aBStats.Field.sB
                        .Data(Def_Collections.Stats2_Field.CS, ConfID) += aBStats.Field.CS
                    End If
                    If sPos = 1 Then
                        .Data(Def_Collections.Stats2_Field.STL, ConfID) += aBStats.Field.sB
                        .Data(Def_Collections.Stats2_Field.CS, ConfID) += aBStats.Field.CS
                        .Data(Def_Collections.Stats2_Field.K, ConfID) += aBStats.Field.PO
                    End If
                    If sPos = 0 Then .Data(Def_Collections.Stats2_Field.K, ConfID) += aBStats.Field.PO
                    .Data(Def_Collections.Stats2_Field.Con, ConfID) += (aBStats.Field.PutOut(sPos) + aBStats.Field.Assist(sPos) + aBStats.Field.FError(sPos))
                    .Data(Def_Collections.Stats2_Field.FPct, ConfID) = CalcFP(glPStatsF(FieldID), ConfID)
                    .Data(Def_Collections.Stats2_Field.RFg, ConfID) = CalcRFg(glPStatsF(FieldID), ConfID)
                    .Data(Def_Collections.Stats2_Field.RF9, ConfID) = CalcRF9(glPStatsF(FieldID), ConfID)
                    .Data(Def_Collections.Stats2_Field.TCg, ConfID) = CalcTCg(glPStatsF(FieldID), ConfID)


#End Region
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Posts the team row BatStats(0) into glTStatsF twice, once in the team's own list at index
    ''' TeamID and once in list 0, each in the conference column and column 0, giving four updates
    ''' per position.
    ''' </summary>
    Sub SaveFieldStats_Team(ByVal sT As Integer)
#Region "team"
        Dim TeamID As Integer = glGA(glData.RTSGame).Team(sT).id
        Dim aBStats As c_BatStats = glGA(glData.RTSGame).Team(sT).BatStats(0)
        For TPos = 0 To 9
            ' Read inside the position loop because the second pass below sets it to 0.
            Dim ConfID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Conf
            For cnt = 0 To 1
                If cnt = 1 Then ConfID = 0
                Dim ListID As Integer = 0
                ' The first pass writes the team's own list and the second writes list 0, which
                ' every team shares; AddFieldGameStat learns which one through Spot.
                For sGameCnt As Integer = 0 To 1
                    If sGameCnt = 1 Then
                        ListID = 0
                    Else
                        ListID = TeamID
                    End If
                    AddFieldGameStat(glTStatsF(ListID), aBStats, TPos, ConfID, TeamID, ListID)
                Next
            Next
        Next
#End Region
    End Sub
    ''' <summary>
    ''' Adds one game of team fielding at Pos into Stat's Conf column, then refreshes the four rates
    ''' from the new sums; Spot is the list index, so Spot 0 marks the shared list, and Team is not
    ''' read.
    ''' </summary>
    Sub AddFieldGameStat(ByRef Stat As Def_Collections.c_Stats3_COL, ByRef GameStats As c_BatStats, ByVal Pos As Integer, ByVal Conf As Integer, ByVal Team As Integer, ByVal Spot As Integer)
        With Stat
            ' Position 0 in list 0 adds 9 to Chances and Start instead of 1; e.g. after one game
            ' posted by both sides, list 0 shows 18 at position 0 and 2 elsewhere, while each team
            ' list shows 1.
            If Pos = 0 And Spot = 0 Then
                .Data(Def_Collections.Stats2_Field.Chances, Conf, Pos) += 9
            Else
                .Data(Def_Collections.Stats2_Field.Chances, Conf, Pos) += 1
            End If
            .Data(Def_Collections.Stats2_Field.PO, Conf, Pos) += GameStats.Field.PutOut(Pos)
            .Data(Def_Collections.Stats2_Field.Assist, Conf, Pos) += GameStats.Field.Assist(Pos)
            .Data(Def_Collections.Stats2_Field.E, Conf, Pos) += GameStats.Field.FError(Pos)
            .Data(Def_Collections.Stats2_Field.DP, Conf, Pos) += GameStats.Field.DP(Pos)

            If Pos = 0 And Spot = 0 Then
                .Data(Def_Collections.Stats2_Field.Start, Conf, Pos) += 9
            Else
                .Data(Def_Collections.Stats2_Field.Start, Conf, Pos) += 1
            End If

            ' Unlike the player rows, GameFielded here takes the raw Played value, not Played/3,
            ' and the three-index CalcRF9 divides that raw sum by 27.
            .Data(Def_Collections.Stats2_Field.GameFielded, Conf, Pos) += GameStats.Field.Played(Pos)
            .Data(Def_Collections.Stats2_Field.PosInnings, Conf, Pos) += GameStats.Field.Played(Pos)
            If Pos = 0 Or Pos = 2 Then
                .Data(Def_Collections.Stats2_Field.BB, Conf, Pos) += GameStats.Field.PB
                .Data(Def_Collections.Stats2_Field.STL, Conf, Pos) += GameStats.Field.sB
                .Data(Def_Collections.Stats2_Field.CS, Conf, Pos) += GameStats.Field.CS
            End If
            If Pos = 1 Then
                .Data(Def_Collections.Stats2_Field.STL, Conf, Pos) += GameStats.Field.sB
                .Data(Def_Collections.Stats2_Field.CS, Conf, Pos) += GameStats.Field.CS
                .Data(Def_Collections.Stats2_Field.K, Conf, Pos) += GameStats.Field.PO
            End If
            If Pos = 0 Then
                .Data(Def_Collections.Stats2_Field.K, Conf, Pos) += GameStats.Field.PO
            End If

            .Data(Def_Collections.Stats2_Field.Con, Conf, Pos) += (GameStats.Field.PutOut(Pos) + GameStats.Field.Assist(Pos) + GameStats.Field.FError(Pos))

            .Data(Def_Collections.Stats2_Field.FPct, Conf, Pos) = CalcFP(Stat, Conf, Pos)
            .Data(Def_Collections.Stats2_Field.RFg, Conf, Pos) = CalcRFg(Stat, Conf, Pos)
            .Data(Def_Collections.Stats2_Field.RF9, Conf, Pos) = CalcRF9(Stat, Conf, Pos)
            .Data(Def_Collections.Stats2_Field.TCg, Conf, Pos) = CalcTCg(Stat, Conf, Pos)


        End With
    End Sub
    ''' <summary>
    ''' Con per Chances for one conference and position, or 0 when Chances is 0; e.g. Con 12 over
    ''' Chances 4 gives 3.
    ''' </summary>
    Function CalcTCg(ByRef Stats As Def_Collections.c_Stats3_COL, ByVal Conf As Integer, ByVal Pos As Integer) As Single
        Dim Ret As Single = 0
        Dim Con As Single = Stats.Data(Def_Collections.Stats2_Field.Con, Conf, Pos)

        Dim chances As Single = Stats.Data(Def_Collections.Stats2_Field.Chances, Conf, Pos)

        If chances > 0 Then Ret = Con / chances

        Return Ret
    End Function
    ''' <summary>
    ''' (PO + Assist) divided by GameFielded/27, or 0 when GameFielded is 0; e.g. 30 plays with
    ''' GameFielded 54 gives 30 / 2 = 15.
    ''' </summary>
    Function CalcRF9(ByRef Stats As Def_Collections.c_Stats3_COL, ByVal Conf As Integer, ByVal Pos As Integer) As Single
        Dim Ret As Single = 0
        Dim O As Single = Stats.Data(Def_Collections.Stats2_Field.PO, Conf, Pos) _
                        + Stats.Data(Def_Collections.Stats2_Field.Assist, Conf, Pos)
        Dim Inn As Single = Stats.Data(Def_Collections.Stats2_Field.GameFielded, Conf, Pos) / 27

        If Inn > 0 Then Ret = O / Inn

        Return Ret
    End Function
    ''' <summary>
    ''' (PO + Assist) / Chances / 9; e.g. 36 plays over 4 chances gives 1. The two-index CalcRFg
    ''' does not divide by 9.
    ''' </summary>
    Function CalcRFg(ByRef Stats As Def_Collections.c_Stats3_COL, ByVal Conf As Integer, ByVal Pos As Integer) As Single
        Dim Ret As Single = 0
        Dim O As Single = Stats.Data(Def_Collections.Stats2_Field.PO, Conf, Pos) _
                        + Stats.Data(Def_Collections.Stats2_Field.Assist, Conf, Pos)
        Dim g As Single = Stats.Data(Def_Collections.Stats2_Field.Chances, Conf, Pos)


        If g > 0 Then Ret = O / g / 9

        Return Ret
    End Function
    ''' <summary>
    ''' (PO + Assist) / (PO + Assist + E), or 0 when all three are 0; e.g. 19 plays and 1 error
    ''' gives 0.95.
    ''' </summary>
    Function CalcFP(ByRef Stats As Def_Collections.c_Stats3_COL, ByVal Conf As Integer, ByVal Pos As Integer) As Single
        Dim Ret As Single = 0
        Dim Opp As Single = Stats.Data(Def_Collections.Stats2_Field.PO, Conf, Pos) _
                            + Stats.Data(Def_Collections.Stats2_Field.Assist, Conf, Pos)
        Dim Tot As Single = Stats.Data(Def_Collections.Stats2_Field.PO, Conf, Pos) _
                            + Stats.Data(Def_Collections.Stats2_Field.Assist, Conf, Pos) _
                            + Stats.Data(Def_Collections.Stats2_Field.E, Conf, Pos)

        If Tot > 0 Then Ret = Opp / Tot
        Return Ret
    End Function

    ''' <summary>
    ''' The two-index overloads read one column of a player row; which overload runs depends on
    ''' whether the argument is c_Stats2_COL or c_Stats3_COL.
    ''' </summary>
    Function CalcTCg(ByRef Stats As Def_Collections.c_Stats2_COL, ByVal Conf As Integer) As Single
        Dim Ret As Single = 0
        Dim Con As Single = Stats.Data(Def_Collections.Stats2_Field.Con, Conf)
        Dim chances As Single = Stats.Data(Def_Collections.Stats2_Field.Chances, Conf)

        If chances > 0 Then Ret = Con / chances

        Return Ret
    End Function
    Function CalcRF9(ByRef Stats As Def_Collections.c_Stats2_COL, ByVal Conf As Integer) As Single
        Dim Ret As Single = 0
        Dim O As Single = Stats.Data(Def_Collections.Stats2_Field.PO, Conf) _
                        + Stats.Data(Def_Collections.Stats2_Field.Assist, Conf)
        ' POs + Assists
        Dim Inn As Single = Stats.Data(Def_Collections.Stats2_Field.GameFielded, Conf) / 27
        ' Only PosInnings decides the result, because the GameFielded/27 value is replaced here.
        Inn = Stats.Data(Def_Collections.Stats2_Field.PosInnings, Conf)
        ' PosInnings/3 is scaled to nine; e.g. 10 plays with PosInnings 54 gives 10 / 18 * 9 = 5.
        If Inn > 0 Then Ret = O / (Inn / 3) * 9


        Return Ret
    End Function
    Function CalcRFg(ByRef Stats As Def_Collections.c_Stats2_COL, ByVal Conf As Integer) As Single
        Dim Ret As Single = 0
        Dim O As Single = Stats.Data(Def_Collections.Stats2_Field.PO, Conf) _
                        + Stats.Data(Def_Collections.Stats2_Field.Assist, Conf)
        Dim g As Single = Stats.Data(Def_Collections.Stats2_Field.Chances, Conf)


        ' Plays per Chances with no further scaling; e.g. 12 over 4 gives 3.
        If g > 0 Then Ret = O / g
        Return Ret
    End Function
    Function CalcFP(ByRef Stats As Def_Collections.c_Stats2_COL, ByVal Conf As Integer) As Single
        Dim Ret As Single = 0
        Dim Opp As Single = Stats.Data(Def_Collections.Stats2_Field.PO, Conf) _
                            + Stats.Data(Def_Collections.Stats2_Field.Assist, Conf)
        Dim Tot As Single = Stats.Data(Def_Collections.Stats2_Field.PO, Conf) _
                            + Stats.Data(Def_Collections.Stats2_Field.Assist, Conf) _
                            + Stats.Data(Def_Collections.Stats2_Field.E, Conf)

        If Tot > 0 Then Ret = Opp / Tot
        Return Ret
    End Function
    ''' <summary>
    ''' Adds one to mGems for the Fielder(1) of each play that matches one of the Column and
    ''' PitchResult cases below, together with the extra Result, NOOuts, ThrowError or POS test that
    ''' each case sets.
    ''' </summary>
    Sub GetGems()
        Dim H As c_PBP
        Dim InnCnt As Integer
        Dim kFielderID As Integer
        Dim kFielder As Integer
        ' The loop starts at 1, so entry 0 is never scanned.
        For InnCnt = 1 To glGA(glData.RTSGame).PBP.Count - 1
            H = glGA(glData.RTSGame).PBP(InnCnt)
            Dim aFound As Boolean = False
            ' The fielding side is the one not batting, which needs BatTeam to be 0 or 1.
            Dim TID As Integer = 1 - H.BatTeam

            Select Case H.Column
                Case 1
                    Select Case H.PitchResult
                        Case 16 To 30
                            If H.ThrowError = False Then
                                aFound = True
                                kFielderID = H.FielderID(1)
                                kFielder = H.Fielder(1)
                            End If
                        Case 46 To 50
                            If H.Result = 6 Then
                                If H.NOOuts = 2 Then
                                    aFound = True
                                    kFielderID = H.FielderID(1)
                                    kFielder = H.Fielder(1)
                                End If
                            End If
                    End Select
                Case 2
                    Select Case H.PitchResult
                        Case 56 To 65
                            If H.Result = 1 Then
                                aFound = True
                                kFielderID = H.FielderID(1)
                                kFielder = H.Fielder(1)
                            End If
                    End Select
                Case 3
                    Select Case H.PitchResult
                        Case 53 To 67
                            If H.NOOuts > 0 Then
                                aFound = True
                                kFielderID = H.FielderID(1)
                                kFielder = H.Fielder(1)
                            End If
                    End Select
                Case 4
                    Select Case H.PitchResult
                        Case 12 To 16
                            If H.Result <> 11 Then
                                aFound = True
                                kFielderID = H.FielderID(1)
                                kFielder = H.Fielder(1)
                            End If
                        Case 26 To 34
                            If H.NOOuts > 0 Then
                                aFound = True
                                kFielderID = H.FielderID(1)
                                kFielder = H.Fielder(1)
                            End If
                    End Select
                    ' In Column 4 this POS-based Select runs after the one above; either can set
                    ' aFound, and both credit the same Fielder(1).
                    If H.POS = 0 Then
                        Select Case H.PitchResult
                            Case 17 To 20
                                If H.NOOuts > 0 Then
                                    aFound = True
                                    kFielderID = H.FielderID(1)
                                    kFielder = H.Fielder(1)
                                End If
                        End Select
                    ElseIf H.POS = 1 Then
                        Select Case H.PitchResult
                            Case 17 To 18
                                If H.NOOuts > 0 Then
                                    aFound = True
                                    kFielderID = H.FielderID(1)
                                    kFielder = H.Fielder(1)
                                End If
                        End Select
                    Else
                        Select Case H.PitchResult
                            Case 7 To 8
                                If H.NOOuts > 0 Then
                                    aFound = True
                                    kFielderID = H.FielderID(1)
                                    kFielder = H.Fielder(1)
                                End If
                        End Select
                    End If
                Case 6
                    Select Case H.PitchResult
                        Case 42 To 56
                            If H.Result = 7 Then
                                aFound = True
                                kFielderID = H.FielderID(1)
                                kFielder = H.Fielder(1)
                            End If
                    End Select
            End Select
            ' The fielder is matched by id against the fielding side's player rows from 1 up, and
            ' the first match is credited at position Fielder(1); an id with no matching row
            ' credits nothing.
            If aFound Then
                For P As Integer = 1 To glGA(glData.RTSGame).Team(TID).BatStats.Count - 1
                    If kFielderID = glGA(glData.RTSGame).Team(TID).BatStats(P).id Then
                        mGems(P, kFielder, 1 - H.BatTeam) += 1
                        Exit For
                    End If
                Next
            End If

            ' aFound is reset by its declaration on each pass, while kFielderID and kFielder keep
            ' old values but are read only when aFound was set on this pass.
            H = Nothing
        Next
    End Sub
End Module
