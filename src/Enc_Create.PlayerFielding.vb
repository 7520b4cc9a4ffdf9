' Builds the encyclopedia's fielding totals for one season by adding two season fielding tables
' into shared stat lists, and supplies the ratio helpers that recompute derived cells after each
' addition. AddPlayerFielding reads glPStatsF rows (player and position) into per-player records
' in glEncStatsP_F. It then reads glPTStatsF rows (player and team) into per-franchise records in
' glEncStatsPT_F, and into year, team and year-plus-team records in glEncStatsPY_F. Each record is
' found or created through index lists kept on the player's glEncUID entry, and a stored index of
' 0 means no record yet. Records are also split by glEncyclopedia.Playoff, so that flag must hold
' the right phase while this runs.
Partial Module Enc_Create


    Public Sub AddPlayerFielding(ByVal iYear As Integer)


        Dim sFStats As String
        Dim sPStats As String
        Dim lIndex As Integer
        Dim lUID As Integer
        Dim lpos As Integer
        Dim lStatID As Integer
        Dim X As Integer
        Dim lPID As Integer
        Dim lPID2 As Integer

        ' Each two-digit pair is a column number in the season table's Data. Pair X feeds
        ' ReplayStats(X), so "04" sends Data(4,0) to slot 0 and "25" sends Data(25,0) to slot 2.
        ' The string is 30 characters long, giving 15 slots.
        sFStats = "041025050607150814091312161718"
        ' Same pair scheme for the real-stat arrays, 15 pairs mapping slot X to a row of RealF_S
        ' or RealF_T. The pairs "00" at slots 6 and 14 read row 0. Slot 6 is then replaced by
        ' EncFieldPTotals anyway.
        sPStats = "011102030405000607080910131400"

        ' Starts at 1, so row 0 of glPStatsF is never read.
        For lIndex = 1 To glPStatsF.Count - 1

            ' The record is found through the encyclopedia player (mUIDID of the row's PID) and
            ' the fielding position. Regular season and playoffs keep separate index arrays.
            lUID = mUIDID(glPStatsF(lIndex).Data(Def_PStats.PID, 0))
            lpos = glPStatsF(lIndex).Data(Def_PStats.FPos, 0)

            lStatID = glEncUID(lUID).FieldStatR(lpos)
            If glEncyclopedia.Playoff = True Then lStatID = glEncUID(lUID).FieldStatP(lpos)

            ' A stored index of 0 means no record exists yet for this player and position. The new
            ' record's list index is written back so later rows add into the same record.
            If lStatID = 0 Then

                glEncStatsP_F.Add(New c_EncStats)
                With glEncStatsP_F(glEncStatsP_F.Count - 1)

                    If glEncyclopedia.Playoff = True Then
                        glEncUID(lUID).FieldStatP(lpos) = glEncStatsP_F.Count - 1
                    Else
                        glEncUID(lUID).FieldStatR(lpos) = glEncStatsP_F.Count - 1
                    End If

                    lStatID = glEncStatsP_F.Count - 1

                    .FPos = lpos
                    .UID = lUID
                    .bPlayoff = glEncyclopedia.Playoff

                End With
            End If


            ' Running sum over all 15 slots, e.g. X=1 takes Mid(sFStats,3,2)="10", so Data(10,0)
            ' is added to ReplayStats(1).
            For X = 0 To CInt(Len(sFStats) / 2) - 1
                glEncStatsP_F(lStatID).ReplayStats(X) += glPStatsF(lIndex).Data(Val(Mid(sFStats, 1 + (X * 2), 2)), 0)
            Next X
            ' Derived cells are recomputed after every row, so they always follow the current
            ' running sums. A cell whose denominator is still 0 keeps whatever the sum loop put
            ' there.
            EncFieldPTotals(glEncStatsP_F(lStatID).ReplayStats, False)


            lPID = CInt(glPStatsF(lIndex).Data(Def_PStats.PID, 0))
            ' Real stats come from the first batter entry linked to the player (slot 0 of
            ' ReverseID_BID), not from a team match.
            lPID2 = glUIDDB(lPID).ReverseID_BID(0)

            For X = 0 To CInt(Len(sPStats) / 2) - 1
                ' With position 0 the real arrays get nothing added for this row, but
                ' EncFieldPTotals still runs on them.
                If lpos > 0 Then
                    glEncStatsP_F(lStatID).RealStats(X) += glBattersDB(lPID2).Stats.RealF_S(Val(Mid(sPStats, 1 + (X * 2), 2)), lpos)
                End If
            Next X
            EncFieldPTotals(glEncStatsP_F(lStatID).RealStats, True)

        Next lIndex

        ' Second pass over the player-by-team rows builds one record per player, franchise,
        ' position and playoff phase.
        For lIndex = 1 To glPTStatsF.Count - 1

            ' Each row with a nonzero position is added twice: at X=0 under its own position, and
            ' at X=1 under position 0, which collects every position together. Rows with position
            ' 0 are skipped entirely here.
            For X = 0 To 1

                ' Re-read on every X, because X=1 overwrites lpos with 0.
                lpos = CInt(glPTStatsF(lIndex).Data(Def_PTStats.FPos, 0))
                If lpos <> 0 Then

                    If X = 1 Then lpos = 0

                    lPID = 0
                    ' The player's six linked batter slots are searched for the one whose team
                    ' equals the row's BB_TID. With several matches the last one wins. With none,
                    ' lPID stays 0 and the row is skipped.
                    For lPID2 = 0 To 5
                        If glUIDDB(glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)).ReverseID_BT(lPID2) = glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0) Then
                            lPID = glUIDDB(glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)).ReverseID_BID(lPID2)
                        End If
                    Next lPID2

                    If lPID > 0 Then


                        Dim lID As Integer
                        Dim lTeamID As Integer
                        Dim lFranchiseID As Integer
                        Dim Y As Integer


                        lID = mUIDID(glPTStatsF(lIndex).Data(Def_PTStats.PID, 0))
                        lTeamID = mTeamID(glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0))

                        lFranchiseID = glEncTeams(lTeamID).Franchise

                        ' The search runs through every entry, so the last entry matching
                        ' franchise, position and phase gives the stat index.
                        lStatID = 0
                        For Y = 0 To glEncUID(lID).TeamStatFNew.Count - 1
                            If glEncUID(lID).TeamStatFNew(Y).FranchiseID = lFranchiseID Then
                                If glEncUID(lID).TeamStatFNew(Y).PosID = lpos Then
                                    If glEncUID(lID).TeamStatFNew(Y).bPlayoff = glEncyclopedia.Playoff Then
                                        lStatID = glEncUID(lID).TeamStatFNew(Y).StatID
                                    End If
                                End If
                            End If
                        Next Y

                        ' Creates the franchise record and registers it on the player's
                        ' TeamStatFNew list, so the lookup above finds it on later rows.
                        If lStatID = 0 Then
                            glEncStatsPT_F.Add(New c_EncStats)
                            With glEncStatsPT_F(glEncStatsPT_F.Count - 1)
                                .Franchise = lFranchiseID
                                .FPos = lpos
                                .bPlayoff = glEncyclopedia.Playoff

                                glEncUID(lID).TeamStatFNew.Add(New c_EncIndex)
                                glEncUID(lID).TeamStatFNew(glEncUID(lID).TeamStatFNew.Count - 1).StatID = glEncStatsPT_F.Count - 1
                                glEncUID(lID).TeamStatFNew(glEncUID(lID).TeamStatFNew.Count - 1).FranchiseID = lFranchiseID
                                glEncUID(lID).TeamStatFNew(glEncUID(lID).TeamStatFNew.Count - 1).PosID = lpos
                                glEncUID(lID).TeamStatFNew(glEncUID(lID).TeamStatFNew.Count - 1).bPlayoff = glEncyclopedia.Playoff
                                lStatID = glEncStatsPT_F.Count - 1

                                .UID = lID
                            End With
                        End If

                        ' lTeamID is reused as the loop counter here. The team ID is no longer
                        ' needed once the franchise record is chosen.
                        For lTeamID = 0 To CInt(Len(sFStats) / 2) - 1
                            glEncStatsPT_F(lStatID).ReplayStats(lTeamID) += glPTStatsF(lIndex).Data(Val(Mid(sFStats, 1 + lTeamID * 2, 2)), 0)
                        Next lTeamID
                        EncFieldPTotals(glEncStatsPT_F(lStatID).ReplayStats, False)

                        ' Repeats the batter lookup from above, so lPID keeps the same value.
                        lUID = glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)
                        For lTeamID = 0 To 5
                            If glUIDDB(lUID).ReverseID_BT(lTeamID) = glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0) Then
                                lPID = glUIDDB(lUID).ReverseID_BID(lTeamID)
                            End If
                        Next lTeamID

                        ' With X=1, lpos is 0, so RealF_T(...,0) supplies the all-positions
                        ' figures.
                        For lTeamID = 0 To CInt(Len(sPStats) / 2) - 1
                            glEncStatsPT_F(lStatID).RealStats(lTeamID) += glBattersDB(lPID).Stats.RealF_T(Val(Mid(sPStats, 1 + lTeamID * 2, 2)), lpos)
                        Next lTeamID
                        EncFieldPTotals(glEncStatsPT_F(lStatID).RealStats, True)
                    End If

                End If
            Next X

        Next lIndex

        ' Third pass puts each row into three glEncStatsPY_F records. The first is keyed by year
        ' with team 0, the second by team with year 0, and the third by both. Unlike the second
        ' pass there is no position filter, so position 0 rows are included.
        For lIndex = 1 To glPTStatsF.Count - 1

            lPID = 0

            ' Rows whose team matches none of the player's six linked batter slots get no year
            ' records.
            For X = 0 To 5
                If glUIDDB(glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)).ReverseID_BT(X) = glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0) Then
                    lPID = glUIDDB(glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)).ReverseID_BID(X)
                End If
            Next X

            If lPID > 0 Then


                Dim lID As Integer
                Dim lTeamID As Integer


                lID = mUIDID(glPTStatsF(lIndex).Data(Def_PTStats.PID, 0))
                lTeamID = mTeamID(glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0))
                lpos = glPTStatsF(lIndex).Data(Def_PTStats.FPos, 0)

                ' Year-only bucket: matched on YearID = iYear and TeamID = 0. The new index entry
                ' created below leaves TeamID unset, so it matches only while a fresh c_EncIndex
                ' holds TeamID 0.
                lStatID = 0
                For X = 0 To glEncUID(lID).YearStatFNew.Count - 1
                    If glEncUID(lID).YearStatFNew(X).YearID = iYear Then
                        If glEncUID(lID).YearStatFNew(X).TeamID = 0 Then
                            If glEncUID(lID).YearStatFNew(X).PosID = lpos Then
                                If glEncUID(lID).YearStatFNew(X).bPlayoff = glEncyclopedia.Playoff Then
                                    lStatID = glEncUID(lID).YearStatFNew(X).StatID
                                End If
                            End If
                        End If
                    End If
                Next X

                ' New record for the player's year total at this position. Team is left unset, and
                ' the index entry is added so later rows reuse it.
                If lStatID = 0 Then
                    glEncStatsPY_F.Add(New c_EncStats)
                    With glEncStatsPY_F(glEncStatsPY_F.Count - 1)
                        .Year = iYear
                        .FPos = lpos
                        .bPlayoff = glEncyclopedia.Playoff

                        glEncUID(lID).YearStatFNew.Add(New c_EncIndex)
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).StatID = glEncStatsPY_F.Count - 1
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).YearID = iYear
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).PosID = lpos
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).bPlayoff = glEncyclopedia.Playoff
                        lStatID = glEncStatsPY_F.Count - 1

                        .UID = lID
                    End With
                End If


                ' Same 15-slot column mapping as the first pass, added into the year record.
                For X = 0 To CInt(Len(sFStats) / 2) - 1
                    glEncStatsPY_F(lStatID).ReplayStats(X) += glPTStatsF(lIndex).Data(Val(Mid(sFStats, 1 + (X * 2), 2)), 0)
                Next X
                EncFieldPTotals(glEncStatsPY_F(lStatID).ReplayStats, False)


                ' The batter ID is looked up again, from 0, before each real-stat block. Every
                ' lookup gives the same result for the row.
                lUID = glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)
                lPID = 0

                For X = 0 To 5
                    If glUIDDB(lUID).ReverseID_BT(X) = glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0) Then
                        lPID = glUIDDB(lUID).ReverseID_BID(X)
                    End If
                Next X

                For X = 0 To CInt(Len(sPStats) / 2) - 1
                    glEncStatsPY_F(lStatID).RealStats(X) += glBattersDB(lPID).Stats.RealF_T(Val(Mid(sPStats, 1 + (X * 2), 2)), lpos)
                Next X
                EncFieldPTotals(glEncStatsPY_F(lStatID).RealStats, True)


                ' Team-only bucket: YearID 0 marks a total across all seasons for this team and
                ' position.
                lStatID = 0

                For X = 0 To glEncUID(lID).YearStatFNew.Count - 1
                    If glEncUID(lID).YearStatFNew(X).YearID = 0 Then
                        If glEncUID(lID).YearStatFNew(X).TeamID = lTeamID Then
                            If glEncUID(lID).YearStatFNew(X).PosID = lpos Then
                                If glEncUID(lID).YearStatFNew(X).bPlayoff = glEncyclopedia.Playoff Then
                                    lStatID = glEncUID(lID).YearStatFNew(X).StatID
                                End If
                            End If
                        End If
                    End If
                Next X

                ' Year is set to 0 on both the stat record and, by omission, the index entry, so
                ' the YearID = 0 lookup above finds it next time.
                If lStatID = 0 Then
                    glEncStatsPY_F.Add(New c_EncStats)
                    With glEncStatsPY_F(glEncStatsPY_F.Count - 1)
                        .Year = 0
                        .Team = lTeamID
                        .FPos = lpos
                        .bPlayoff = glEncyclopedia.Playoff

                        glEncUID(lID).YearStatFNew.Add(New c_EncIndex)
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).StatID = glEncStatsPY_F.Count - 1
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).TeamID = lTeamID
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).PosID = lpos
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).bPlayoff = glEncyclopedia.Playoff
                        lStatID = glEncStatsPY_F.Count - 1

                        .UID = lID
                    End With
                End If

                For X = 0 To CInt(Len(sFStats) / 2) - 1
                    glEncStatsPY_F(lStatID).ReplayStats(X) += glPTStatsF(lIndex).Data(Val(Mid(sFStats, 1 + (X * 2), 2)), 0)
                Next X
                EncFieldPTotals(glEncStatsPY_F(lStatID).ReplayStats, False)


                lPID = 0
                lUID = glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)
                For X = 0 To 5
                    If glUIDDB(lUID).ReverseID_BT(X) = glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0) Then
                        lPID = glUIDDB(lUID).ReverseID_BID(X)
                    End If
                Next X

                For X = 0 To CInt(Len(sPStats) / 2) - 1
                    glEncStatsPY_F(lStatID).RealStats(X) += glBattersDB(lPID).Stats.RealF_T(Val(Mid(sPStats, 1 + (X * 2), 2)), lpos)
                Next X
                EncFieldPTotals(glEncStatsPY_F(lStatID).RealStats, True)


                ' Year-and-team bucket: both keys must match, along with position and phase.
                lStatID = 0

                For X = 0 To glEncUID(lID).YearStatFNew.Count - 1
                    If glEncUID(lID).YearStatFNew(X).YearID = iYear Then
                        If glEncUID(lID).YearStatFNew(X).TeamID = lTeamID Then
                            If glEncUID(lID).YearStatFNew(X).PosID = lpos Then
                                If glEncUID(lID).YearStatFNew(X).bPlayoff = glEncyclopedia.Playoff Then
                                    lStatID = glEncUID(lID).YearStatFNew(X).StatID
                                End If
                            End If
                        End If
                    End If
                Next X

                ' Only this bucket also stores display fields: the team name, a year taken from a
                ' linked batter entry, and the franchise.
                If lStatID = 0 Then
                    glEncStatsPY_F.Add(New c_EncStats)
                    With glEncStatsPY_F(glEncStatsPY_F.Count - 1)
                        .Team = lTeamID
                        .Year = iYear
                        .FPos = lpos
                        .PicTeam = glTeamsDB(glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0)).sName

                        .bPlayoff = glEncyclopedia.Playoff

                        ' Unlike the other lookups this one stops at the first match, so PicYear
                        ' comes from the first linked batter slot on this team.
                        For X = 0 To 5
                            If glUIDDB(glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)).ReverseID_BT(X) = glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0) Then
                                .PicYear = glBattersDB(glUIDDB(glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)).ReverseID_BID(X)).Year
                                Exit For
                            End If
                        Next X
                        .Franchise = glEncTeams(lTeamID).Franchise

                        glEncUID(lID).YearStatFNew.Add(New c_EncIndex)
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).StatID = glEncStatsPY_F.Count - 1
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).TeamID = lTeamID
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).YearID = iYear
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).PosID = lpos
                        glEncUID(lID).YearStatFNew(glEncUID(lID).YearStatFNew.Count - 1).bPlayoff = glEncyclopedia.Playoff
                        lStatID = glEncStatsPY_F.Count - 1

                        .UID = lID
                    End With
                End If

                For X = 0 To CInt(Len(sFStats) / 2) - 1
                    glEncStatsPY_F(lStatID).ReplayStats(X) += glPTStatsF(lIndex).Data(Val(Mid(sFStats, 1 + (X * 2), 2)), 0)
                Next X
                EncFieldPTotals(glEncStatsPY_F(lStatID).ReplayStats, False)


                lPID = 0
                lUID = glPTStatsF(lIndex).Data(Def_PTStats.PID, 0)
                For X = 0 To 5
                    If glUIDDB(lUID).ReverseID_BT(X) = glPTStatsF(lIndex).Data(Def_PTStats.BB_TID, 0) Then
                        lPID = glUIDDB(lUID).ReverseID_BID(X)
                    End If
                Next X

                For X = 0 To CInt(Len(sPStats) / 2) - 1
                    glEncStatsPY_F(lStatID).RealStats(X) += glBattersDB(lPID).Stats.RealF_T(Val(Mid(sPStats, 1 + (X * 2), 2)), lpos)
                Next X
                EncFieldPTotals(glEncStatsPY_F(lStatID).RealStats, True)


            End If
        Next lIndex
    End Sub

    ''' <summary>
    ''' Fills derived fielding cells 6, 9, 10 and 11 of a 15-slot array from its summed cells. bReal
    ''' picks the divisor applied to slot 2.
    ''' </summary>
    Public Sub EncFieldPTotals(ByRef Stats() As Single, ByVal bReal As Boolean)

        Dim Num As Single
        Dim Den As Single

        ' Example: slots 3, 4, 5 = 10, 90, 5 give slot 6 = 105. This runs with no guard, so it
        ' always replaces slot 6.
        Stats(6) = Stats(3) + Stats(4) + Stats(5)

        Num = Stats(4) + Stats(3)
        Den = Stats(4) + Stats(3) + Stats(5)
        ' With the numbers above, slot 9 = 100 / 105, about 0.952. If slots 3 to 5 are all 0 the
        ' cell is left unchanged.
        If Den > 0 Then Stats(9) = Num / Den

        ' Real arrays divide slot 2 by 9 and replay arrays by 27, so for the same slot 2 the
        ' replay ratio is three times the real one. Example: slot 2 = 270 gives a divisor of 30
        ' (real) or 10 (replay). With slots 3+4 = 100 that makes slot 10 = 3.33 or 10.
        Num = Stats(4) + Stats(3)
        If bReal Then
            Den = Stats(2) / 9
        Else
            Den = Stats(2) / 27
        End If
        If Den > 0 Then Stats(10) = Num / Den

        ' Slot 11 divides the same sum by slot 0, e.g. 100 / 20 = 5. It is skipped when slot 0 is
        ' 0.
        Num = Stats(4) + Stats(3)
        Den = Stats(0)
        If Den > 0 Then Stats(11) = Num / Den


    End Sub

    ''' <summary>
    ''' Recomputes derived cells 13, 14, 15, 16, 23, 24 and 26 of a batting array from its summed
    ''' cells. Each ratio is skipped when its denominator is 0, which leaves the old value in place.
    ''' </summary>
    Public Sub EncBatPTotals(ByRef Stats() As Single)

        Dim Num As Single
        Dim Den As Single

        ' Example: slot 4 = 30 and slot 2 = 100 give slot 13 = 0.3.
        Num = Stats(4)
        Den = Stats(2)
        If Den > 0 Then Stats(13) = Num / Den
        Num = Stats(4) + Stats(11) + Stats(19)
        Den = Stats(2) + Stats(11) + Stats(19) + Stats(21)
        If Den > 0 Then Stats(14) = Num / Den
        Num = Stats(17)
        Den = Stats(2)
        If Den > 0 Then Stats(15) = Num / Den
        ' Built from slots 14 and 15 even when either ratio was skipped above, so it then uses
        ' their earlier values.
        Stats(16) = Stats(14) + Stats(15)

        ' Slot 23 multiplies slot 17 by the sum of slots 4 and 11, then divides by the sum of
        ' slots 2 and 11. Slot 26 then divides slot 23 by slot 0, so the order of these two steps
        ' matters.
        Num = Stats(17) * (Stats(4) + Stats(11))
        Den = Stats(2) + Stats(11)
        If Den > 0 Then Stats(23) = Num / Den
        Num = Stats(9)
        Den = Stats(9) + Stats(10)
        If Den > 0 Then Stats(24) = Num / Den
        Num = Stats(23)
        Den = Stats(0)
        If Den > 0 Then Stats(26) = Num / Den

    End Sub

    ''' <summary>
    ''' Recomputes derived cells 2, 3, 22, 23, 24, 26 and 27 of a pitching array. Each ratio is
    ''' skipped when its denominator is 0.
    ''' </summary>
    Public Sub EncPitchPTotals(ByRef Stats() As Single)

        Dim Num As Single
        Dim Den As Single

        ' Example: slots 0 and 1 = 15 and 5 give slot 2 = 15 / 20 = 0.75.
        Num = Stats(0)
        Den = Stats(1) + Stats(0)
        If Den > 0 Then Stats(2) = Num / Den
        ' Slot 10 is divided by 3 before use in each ratio below. For example, slot 10 = 27 gives
        ' 9, and with slot 13 = 4 slot 3 becomes 36 / 9 = 4.
        Num = Stats(13) * 9
        Den = Stats(10) / 3
        If Den > 0 Then Stats(3) = Num / Den
        Num = Stats(11) + Stats(15)
        Den = Stats(10) / 3
        If Den > 0 Then Stats(22) = Num / Den
        Num = Stats(17)
        Den = Stats(15)
        If Den > 0 Then Stats(23) = Num / Den
        Num = Stats(17) * 9
        Den = Stats(10) / 3
        If Den > 0 Then Stats(24) = Num / Den
        Num = Stats(15) * 9
        Den = Stats(10) / 3
        If Den > 0 Then Stats(26) = Num / Den
        Num = Stats(11) * 9
        Den = Stats(10) / 3
        If Den > 0 Then Stats(27) = Num / Den
    End Sub

End Module
